' Lets the user pick the current operator and work, maintain the operator list, and set display
' options, all read from and written to SettingsModule.Settings. Load fills the controls from the
' settings, the add and delete buttons rewrite the "/"-separated Operateur string and save it at
' once, and Save copies every control back before closing. The LoadOk flag is true only while Load
' runs, so the checkbox handlers skip their reloads while Load is setting the controls.
Imports Support

Namespace NORMENIA
Public Class FrmOpera_Trav
    ''' <summary>
    ''' Set from the combo texts by Save and cleared to "" by Cancel, so a caller can read the
    ''' outcome after the form closes.
    ''' </summary>
    Friend _currentOperator As String
    Friend _currentWork As String
    Dim LoadOk As Boolean = False
    Private Sub ButAddOpe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddOpe.Click
        Try
            ' InputBox returns "" when cancelled, so the trim test ignores both a cancel and blank
            ' input.
            Dim FrmParam As String = InputBox(LocalizedStrings.ajouterElementListe, LocalizedStrings.ajouterElementListe, "")
            If Not FrmParam.Trim = "" Then
                Dim tablist As New ArrayList
                Dim uneLine As String = SettingsModule.Settings.Operateur
                Dim lesmotsline() As String = Split(uneLine, "/")
                For Each lemot As String In lesmotsline
                    tablist.Add(lemot)
                Next
                ' The duplicate test uses exact, case-sensitive matching, so "paul" is still added
                ' when "Paul" exists.
                If tablist.IndexOf(FrmParam) = -1 Then
                    ' Appends to the saved string, e.g. "A/B" plus "C" gives "A/B/C".
                    uneLine = uneLine & "/" & FrmParam
                    SettingsModule.Settings.Operateur = uneLine
                    SettingsModule.Settings.Save()
                    ' The combo is rebuilt from the saved string, keeping its order identical to
                    ' the stored list, which the delete handler depends on.
                    cboOperateur.Items.Clear()
                    lesmotsline = Split(uneLine, "/")
                    For Each lemot As String In lesmotsline
                        cboOperateur.Items.Add(lemot)
                    Next
                    cboOperateur.Text = FrmParam
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ButDelOpe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelOpe.Click
        ' With an empty combo there is nothing to delete, and SelectedIndex would be -1.
        If cboOperateur.Items.Count <= 0 Then Exit Sub
        Dim Reps As MsgBoxResult = MsgBox(LocalizedStrings.supprimerElement & cboOperateur.Text, vbYesNo, "")
        If Reps = MsgBoxResult.Yes Then
            Dim uneLine As String = SettingsModule.Settings.Operateur
            Dim lesmots() As String = Split(uneLine, "/")
            Dim tablist As New ArrayList
            For Each lemot As String In lesmots
                tablist.Add(lemot)
            Next
            ' Removes by position, so the combo items must stay in the same order as the saved
            ' "/" list.
            tablist.RemoveAt(cboOperateur.SelectedIndex)
            ' The combo item is removed by its text, while the stored list is cut at the selected
            ' position.
            cboOperateur.Items.Remove(cboOperateur.Text)
            ' Selects the first remaining operator so the combo does not keep showing the deleted
            ' name.
            If cboOperateur.Items.Count > 0 Then cboOperateur.SelectedIndex = 0
            uneLine = ""
            ' Rejoins without a trailing separator, e.g. "A" and "C" give "A/C".
            For i As Integer = 0 To tablist.Count - 1
                If i < tablist.Count - 1 Then
                    uneLine += tablist(i) + "/"
                Else
                    uneLine = uneLine + tablist(i)
                End If
            Next
            SettingsModule.Settings.Operateur = uneLine
            SettingsModule.Settings.Save()
        End If
    End Sub

    Private Sub FrmOpera_Trav_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadOk = True
        ' The spreading box is hidden and its setting is forced to False on every load, so nothing
        ' in this form can check it and Save always writes False back.
        ChkEpandage.Visible = False
        SettingsModule.Settings.WelrilinEpand = False
        SettingsModule.Settings.Save()
        ChkEpandage.Checked = SettingsModule.Settings.WelrilinEpand
        ' This tests the controls as the designer left them, before the settings are applied; when
        ' neither is checked, OpeNormal is saved as True so the assignment below keeps Normal
        ' checked.
        If Not ChkNormal.Checked AndAlso Not ChkTranp.Checked Then
            ChkNormal.Checked = True
            SettingsModule.Settings.OpeNormal = True
            SettingsModule.Settings.Save()
        End If
        ChkNormal.Checked = SettingsModule.Settings.OpeNormal
        ChkTranp.Checked = SettingsModule.Settings.Transportor

        ChkSeeOpeName.Checked = SettingsModule.Settings.ShowOpeName
        RadOnBar.Checked = SettingsModule.Settings.OpeOnTitle
        RadOnMap.Checked = SettingsModule.Settings.OpeOnMap
        ChkSeeOpeName.Checked = SettingsModule.Settings.ShowOpeName
        Dim uneLine As String = SettingsModule.Settings.Operateur
        Dim lesmots() As String = Split(uneLine, "/")
        cboOperateur.Items.Clear()
        For Each lemot As String In lesmots
            cboOperateur.Items.Add(lemot)
        Next
        ' Setting Text selects a matching item; if the saved operator is not in the list,
        ' SelectedIndex stays -1 and the first operator is chosen instead.
        cboOperateur.Text = SettingsModule.Settings.OperateurEnCours
        If cboOperateur.SelectedIndex < 0 Then cboOperateur.SelectedIndex = 0

        uneLine = SettingsModule.Settings.Travaux
        ' The work list uses ";" as its separator, unlike the "/" of the operator list.
        Dim lesmots2() As String = Split(uneLine, ";")
        Cbodomt.Items.Clear()
        Cbodomt.Items.AddRange(lesmots2)
        Cbodomt.Text = SettingsModule.Settings.TravauxEncours

        Cbocolor.Text = SettingsModule.Settings.TrackColor
        RadUseIdConfig.Checked = SettingsModule.Settings.UseIdDeConfig
        RadDefUser.Checked = Not SettingsModule.Settings.UseIdDeConfig
        ' A stored color that matches no item, such as the "" saved for "Automatique", leaves
        ' SelectedIndex at -1, so the first item is selected.
        If Cbocolor.SelectedIndex < 0 Then Cbocolor.SelectedIndex = 0
        ' Cleared here so that checkbox changes made by the user after loading run their handlers.
        LoadOk = False
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        _currentWork = Cbodomt.Text
        _currentOperator = cboOperateur.Text
        SettingsModule.Settings.OperateurEnCours = _currentOperator
        SettingsModule.Settings.TravauxEncours = _currentWork
        ' "Automatique" is stored as an empty string rather than as its label.
        If Not Cbocolor.Text = "Automatique" Then
            SettingsModule.Settings.TrackColor = Cbocolor.Text

        Else
            SettingsModule.Settings.TrackColor = ""
        End If
        SettingsModule.Settings.WelrilinEpand = ChkEpandage.Checked
        SettingsModule.Settings.Transportor = ChkTranp.Checked
        SettingsModule.Settings.OpeNormal = ChkNormal.Checked
        SettingsModule.Settings.ShowOpeName = ChkSeeOpeName.Checked
        SettingsModule.Settings.OpeOnTitle = RadOnBar.Checked
        SettingsModule.Settings.OpeOnMap = RadOnMap.Checked
        SettingsModule.Settings.UseIdDeConfig = RadUseIdConfig.Checked
        SettingsModule.Settings.Save()
        Close()
        GC.Collect()
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        ' Cancel writes no settings, but operators added or deleted while the form was open stay
        ' saved, because those buttons save immediately.
        _currentWork = ""
        _currentOperator = ""

        Close()
        GC.Collect()
    End Sub
    Private Sub ChkTranp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkTranp.CheckedChanged
        ' Skipped while Load is setting the checkboxes from the settings.
        If LoadOk Then Exit Sub

        ' Checking the box reloads the operator list, the current operator and the track color
        ' from the saved settings, discarding unsaved combo edits.
        If ChkTranp.Checked Then
            Dim uneLine As String = SettingsModule.Settings.Operateur
            Dim lesmots() As String = Split(uneLine, "/")
            cboOperateur.Items.Clear()
            For Each lemot As String In lesmots
                cboOperateur.Items.Add(lemot)
            Next
            cboOperateur.Text = SettingsModule.Settings.OperateurEnCours
            If cboOperateur.SelectedIndex < 0 Then cboOperateur.SelectedIndex = 0

            uneLine = SettingsModule.Settings.Travaux
            Dim lesmots2() As String = Split(uneLine, ";")

            Cbocolor.Text = SettingsModule.Settings.TrackColor

        End If
    End Sub

    Private Sub ChkEpandage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkEpandage.CheckedChanged
        ' Runs before the LoadOk test, so the color combo is enabled or disabled even while the
        ' form loads.
        Cbocolor.Enabled = Not ChkEpandage.Checked
        If LoadOk Then Exit Sub
        ' Same reload as for the transport box: operator list, current operator and track color
        ' are taken back from the saved settings.
        If ChkEpandage.Checked Then
            Dim uneLine As String = SettingsModule.Settings.Operateur
            Dim lesmots() As String = Split(uneLine, "/")
            cboOperateur.Items.Clear()
            For Each lemot As String In lesmots
                cboOperateur.Items.Add(lemot)
            Next
            cboOperateur.Text = SettingsModule.Settings.OperateurEnCours
            If cboOperateur.SelectedIndex < 0 Then cboOperateur.SelectedIndex = 0

            uneLine = SettingsModule.Settings.Travaux
            Dim lesmots2() As String = Split(uneLine, ";")

            Cbocolor.Text = SettingsModule.Settings.TrackColor
        End If
    End Sub

    Private Sub ChkSeeOpeName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSeeOpeName.CheckedChanged
        ' The group is usable only while showing the operator name is checked.
        GroupBox2.Enabled = ChkSeeOpeName.Checked
    End Sub
End Class
End Namespace
