' A dialog for choosing a polyline type and a colour. The list of types is kept as a
' comma-separated string in the shared settings. The add and delete buttons rewrite that string,
' save it at once and rebuild the type combo from it. Confirming copies both combo texts into
' Couleur and Type and remembers the colour. Cancelling sets Cancel and clears both, so callers
' read these properties after the form closes.
Namespace NORMENIA
Public Class FrmSetPolyline
    Private isCancelled As Boolean = False
    Public ReadOnly Property Cancel As Boolean
        Get
            Return isCancelled
        End Get
    End Property
    Private Sub ButCancel_Click(sender As System.Object, e As System.EventArgs)
        isCancelled = True
        Me.Close()
    End Sub
    Private Sub FrmSetPolyline_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim plineDef As String = Global.Support.SettingsModule.Settings.PolylineDef
        ' The combo items keep the order of the settings string, which lets the delete handler use
        ' one index for both.
        Dim liste() As String = Split(plineDef, ",")
        Me.cboType.Items.Clear()
        For Each el As String In liste
            Dim ndx As Integer = Me.cboType.Items.Add(el)
        Next
        Me.cboType.SelectedIndex = 0
        Me.cboCouleur.SelectedIndex = 0
        ' Setting Text after the index makes the last confirmed colour replace the first entry as
        ' the default.
        Me.cboCouleur.Text = Global.Support.SettingsModule.Settings.LastColor
    End Sub
    Private selectedCouleur As String
    Private selectedType As String
    Public ReadOnly Property Couleur
        Get
            Return selectedCouleur
        End Get
    End Property
    Public ReadOnly Property Type
        Get
            Return selectedType
        End Get
    End Property
    Private Sub OnSelectCouleur(sender As System.Object, e As System.EventArgs) Handles btnAjouter.Click
        Me.selectedCouleur = Me.cboCouleur.Text
        Me.selectedType = Me.cboType.Text
        ' The colour is saved so the next Load can preselect it.
        Global.Support.SettingsModule.Settings.LastColor = Me.cboCouleur.Text
        Global.Support.SettingsModule.Settings.Save()
        Me.Close()
    End Sub
    Private Sub ButAddElement_Click(sender As System.Object, e As System.EventArgs) Handles ButAddElement.Click
        Try
            Dim element As String = InputBox(Global.Support.LocalizedStrings.ajouterElementListe, Global.Support.LocalizedStrings.ajouterElementListe)
            ' InputBox returns an empty string when cancelled, so cancelling or entering blanks
            ' leaves the list unchanged.
            If element.Trim = "" Then Exit Sub
            Dim arrList As New ArrayList
            Dim plineDef As String = Global.Support.SettingsModule.Settings.PolylineDef
            Dim liste() As String = Split(plineDef, ",")
            For Each el As String In liste
                Dim ndx As Integer = arrList.Add(el)
            Next
            ' Only exact, case-sensitive new entries are appended; for example, "A,B" plus "C"
            ' becomes "A,B,C", while entering "B" again does nothing.
            If Not arrList.IndexOf(element) <> -1 Then
                plineDef = plineDef & "," & element
                Global.Support.SettingsModule.Settings.PolylineDef = plineDef
                Global.Support.SettingsModule.Settings.Save()
                Me.cboType.Items.Clear()
                liste = Split(plineDef, ",")
                For Each el As String In liste
                    Me.cboType.Items.Add(el)
                Next
                Me.cboType.Text = element
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButDelelement_Click(sender As System.Object, e As System.EventArgs) Handles ButDelelement.Click
        ' At least one type is always kept, so the Load handler can still select index 0.
        If (Me.cboType.Items.Count <= 1) Then Exit Sub
        If MsgBox(Global.Support.LocalizedStrings.supprimerElement & Me.cboType.Text, MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes Then
            Dim plineDef As String = Global.Support.SettingsModule.Settings.PolylineDef
            Dim liste() As String = Split(plineDef, ",")
            Dim arrList As New ArrayList
            For Each el As String In liste
                arrList.Add(el)
            Next
            ' The entry is removed by position in the settings list but by text in the combo,
            ' which relies on both having the same order.
            arrList.RemoveAt(Me.cboType.SelectedIndex)
            Me.cboType.Items.Remove(Me.cboType.Text)
            If (Me.cboType.Items.Count > 0) Then Me.cboType.SelectedIndex = 0
            plineDef = ""
            ' The remaining entries are joined with commas and no trailing comma, so ["A","C"]
            ' gives "A,C".
            For i = 0 To arrList.Count - 1
                If i < arrList.Count - 1 Then
                    plineDef += arrList(i) + ","
                Else
                    plineDef += arrList(i)
                End If

            Next
            Global.Support.SettingsModule.Settings.PolylineDef = plineDef
            Global.Support.SettingsModule.Settings.Save()
        End If


    End Sub

    Private Sub OnCancelSelection(sender As System.Object, e As System.EventArgs) Handles ButCancel.Click
        isCancelled = True
        ' Clearing both values means a cancelled dialog reports Nothing even if a selection was
        ' made before.
        Me.selectedCouleur = Nothing
        Me.selectedType = Nothing
        Me.Close()
    End Sub
End Class
End Namespace
