Namespace NORMENIA
''' <summary>
''' Picks the layers watched by the proximity alert and by the inclusion alert, the alert
''' distance in metres and the highlight colour. The choices are saved in the settings
''' ProximityList and InclusionList (layer names joined by "|"), ProximityDistance and
''' ProximityHighlightColor, which the main window reads after this window closes.
''' </summary>
Public Class FrmProximity
    Dim _layerNames As List(Of String)

    ''' <summary>
    ''' layerNames are the layers offered in both lists.
    ''' </summary>
    Sub New(ByVal layerNames As List(Of String))
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _layerNames = layerNames
    End Sub

    Private Sub FrmProximity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Layers already in a saved list start checked.
        Dim proximityNames As String() = SettingsModule.Settings.ProximityList.Split("|"c)
        Dim inclusionNames As String() = SettingsModule.Settings.InclusionList.Split("|"c)
        For Each name As String In _layerNames
            clbProximity.Items.Add(name, proximityNames.Contains(name))
            clbInclusion.Items.Add(name, inclusionNames.Contains(name))
        Next

        ' A saved distance outside the box's range is brought back inside it.
        nudDistance.Value = Math.Min(nudDistance.Maximum, Math.Max(nudDistance.Minimum, CDec(SettingsModule.Settings.ProximityDistance)))
        btnColor.BackColor = SettingsModule.Settings.ProximityHighlightColor
    End Sub

    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        ColorDialog1.Color = btnColor.BackColor
        If ColorDialog1.ShowDialog(Me) = DialogResult.OK Then
            btnColor.BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub btnEnregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnregistrer.Click
        ' Checked layers are saved in list order, e.g. "Ruisseaux|Chemins"; none checked saves "".
        SettingsModule.Settings.ProximityList = String.Join("|", clbProximity.CheckedItems.Cast(Of String)())
        SettingsModule.Settings.InclusionList = String.Join("|", clbInclusion.CheckedItems.Cast(Of String)())
        SettingsModule.Settings.ProximityDistance = CDbl(nudDistance.Value)
        SettingsModule.Settings.ProximityHighlightColor = btnColor.BackColor
        SettingsModule.Settings.Save()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Closes without saving, so the settings keep their earlier value.
    ''' </summary>
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
