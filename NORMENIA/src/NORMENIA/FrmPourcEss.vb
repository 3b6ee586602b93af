' Lets the user split a basket across up to four grid rows, each holding a species, product,
' destination and percentage, then saves them as basket entries. Load pre-fills row 1 from the
' last saved entry and keeps its destination for later row edits. Clicks on the grid clear a row
' or open picker dialogs, and re-style column 0 to show whether the row holds data. Save checks
' the percentages and the configured basket volume, then turns each percentage into a capacity. A
' label tracks the basket count through an event that is unsubscribed on close.
Imports C1.Win.C1FlexGrid

Namespace NORMENIA
Public Class FrmPourcEss
    Private mDestination As String

    Private Sub FrmPourcEss_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Skip(1) leaves header row 0 at its default height, so only the data rows become 80 high.
        For Each Row As Row In GrdPoucEssence.Rows.OfType(Of Row).Skip(1)
            Row.Height = 80
        Next
        GrdPoucEssence.Cols(0).Style = GrdPoucEssence.Styles.Fixed

        ' The event is reached through the Panier type rather than an instance, so it is detached
        ' in FormClosed.
        AddHandler Panier.CurrentPanierCountChanged, AddressOf UpdatePanierCount

        ' Fills the label once, because the handler only runs when the count changes.
        UpdatePanierCount(Nothing, EventArgs.Empty)

        Dim oPanier As Panier.Entry = Panier.GetLastPanier()

        If oPanier IsNot Nothing Then

            GrdPoucEssence(1, 1) = oPanier.Species
            GrdPoucEssence(1, 2) = oPanier.Product
            GrdPoucEssence(1, 3) = oPanier.Destination
            ' Becomes the destination written into any row later filled through FrmPanier, and
            ' stays Nothing when there is no previous entry.
            mDestination = oPanier.Destination
        End If

    End Sub
    Private Sub UpdatePanierCount(sender As Object, e As EventArgs)

        LabNbVoy.Text = Panier.CurrentPanierCount

    End Sub

    Private Sub FrmPourcEss_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Without this, the Panier event would keep a reference to this closed form and keep
        ' calling its handler.
        RemoveHandler Panier.CurrentPanierCountChanged, AddressOf UpdatePanierCount
    End Sub

    Private Sub GrdPoucEssence_MouseClick(sender As Object, e As MouseEventArgs) Handles GrdPoucEssence.MouseClick
        'Read the current Row
        Dim pHitTest As HitTestInfo = GrdPoucEssence.HitTest(e.X, e.Y)
        ' Row 0 is the header, so only clicks on data cells are handled.
        If pHitTest.Row > 0 AndAlso pHitTest.Type = HitTestTypeEnum.Cell Then

            ' Column 0 acts as a clear button for its row.
            If pHitTest.Column = 0 Then
                GrdPoucEssence(pHitTest.Row, 1) = Nothing
                GrdPoucEssence(pHitTest.Row, 2) = Nothing
                GrdPoucEssence(pHitTest.Row, 3) = Nothing
                GrdPoucEssence(pHitTest.Row, 4) = Nothing
                GrdPoucEssence.Refresh()
            ElseIf pHitTest.Column = 3 Then
                Using frm As New FrmPanierDestination
                    frm.SelectedDestination = GrdPoucEssence(pHitTest.Row, 3)
                    Dim res As DialogResult = frm.ShowDialog(Me)
                    If res <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    Else
                        ' Cancelling leaves the cell unchanged and skips the style update below.
                        GrdPoucEssence(pHitTest.Row, 3) = frm.SelectedDestination
                    End If
                End Using
            Else

                Using frm As New FrmPanier(GrdPoucEssence(pHitTest.Row, 1), GrdPoucEssence(pHitTest.Row, 2), GrdPoucEssence(pHitTest.Row, 3))
                    Dim res As DialogResult = frm.ShowDialog(Me)
                    If res <> Windows.Forms.DialogResult.OK Then
                        Exit Sub
                    Else
                        GrdPoucEssence(pHitTest.Row, 1) = frm.SelectedEssence
                        GrdPoucEssence(pHitTest.Row, 2) = frm.SelectedProduit
                        ' Any destination already in the row is replaced by the one kept at load.
                        GrdPoucEssence(pHitTest.Row, 3) = mDestination
                        GrdPoucEssence(pHitTest.Row, 4) = frm.SelectedPercent
                    End If
                End Using

            End If

            Dim IsEmpty As Boolean = True
            For i As Integer = 1 To 4
                If GrdPoucEssence(pHitTest.Row, i) IsNot Nothing Then
                    IsEmpty = False
                End If
            Next
            ' The marker column stays in the fixed style only while all four fields are Nothing.
            GrdPoucEssence.SetCellStyle(pHitTest.Row, 0, If(IsEmpty, GrdPoucEssence.Styles.Fixed, GrdPoucEssence.Styles("OTableStyle")))
        End If
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Using frm As New FrmPanierConfig
            Dim res As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try

            'Check %
            Dim TotalPourcentage As Integer = 0
            ' Only rows 1 to 4 are read. Percentages that do not parse as integers add nothing
            ' here.
            For i As Integer = 1 To 4
                Dim iPourcent As Integer
                If Integer.TryParse(GrdPoucEssence(i, 4), iPourcent) Then
                    TotalPourcentage += iPourcent
                End If
            Next
            ' For example, 60 and 50 total 110 and are rejected. The basket volume must also be
            ' non-zero before any entry is built.
            If TotalPourcentage > 100 Then Throw New ApplicationException(Support.LocalizedStrings.PanierTotalPourcentage)

            'Check Capacité Panier
            If Support.SettingsModule.Settings.PanierBasketVolume = 0 Then
                Throw New ApplicationException(Support.LocalizedStrings.VousDevezSpécifierLeVolumeDuPanier)
            End If

            Dim l As New List(Of Panier.Entry)
            For i As Integer = 1 To 4
                Dim Essence = GrdPoucEssence(i, 1)
                Dim Product = GrdPoucEssence(i, 2)
                Dim Destination = GrdPoucEssence(i, 3)
                Dim Percent = GrdPoucEssence(i, 4)

                ' A fully empty row is skipped. A partly filled row reports the first missing
                ' field in the order species, product, destination, percent.
                If {Essence, Product, Destination, Percent}.All(Function(x) x Is Nothing) Then
                    'do nothing, all fields are empty
                Else
                    If Essence Is Nothing Then
                        Throw New ApplicationException(Support.LocalizedStrings.VousDevezSpécifierLEssence)
                    End If
                    If Product Is Nothing Then
                        Throw New ApplicationException(Support.LocalizedStrings.VousDevezSpécifierLeProduit)
                    End If
                    If Destination Is Nothing Then
                        Throw New ApplicationException(Support.LocalizedStrings.VousDevezSpécifierLaDestination)
                    End If
                    If Percent Is Nothing Then
                        Throw New ApplicationException(Support.LocalizedStrings.VousDevezSpécifierLePourcentage)
                    End If
                    ' With 25 percent of volume 30, the result is 7.5, and CInt rounds half to
                    ' even, giving 8. With 50 percent of volume 5, 2.5 becomes 2. A non-numeric
                    ' percent throws here and reaches the generic handler.
                    Dim CapaciteEntry As Integer = CInt(Convert.ToDouble(Percent) / 100 * Convert.ToDouble(Support.SettingsModule.Settings.PanierBasketVolume))
                    l.Add(New Panier.Entry(Essence, Product, Destination, CapaciteEntry))
                End If
            Next

            Panier.AddPanier(l)

            ' Reached only when every check passed, so a failed save keeps the form open.
            Me.Close()

        Catch ex As ApplicationException
            ' Validation messages are shown as they are. Any other exception gets the localized
            ' error prefix.
            MsgBox(ex.Message, vbInformation, Me.Text)
        Catch ex As Exception
            MsgBox(Support.LocalizedStrings._Error & vbNewLine & ex.Message, vbInformation, Me.Text)
        End Try
    End Sub

    Private Sub btnStatistics_Click(sender As Object, e As EventArgs) Handles btnStatistics.Click
        Using frm As New FrmPanierStatistics
            Dim res As DialogResult = frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        Me.Close()
    End Sub
End Class
End Namespace
