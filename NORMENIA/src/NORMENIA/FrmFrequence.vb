' Lets the user step one setting up or down and save it. The caller sets _mode before the form
' loads to choose the setting: 1 for FreqAbat, 2 for FreqTrans, 3 for TailleSweep, anything else
' for Frequence. Load reads the current value and builds the list of allowed steps. The plus and
' minus buttons change _Frequence, and Enregistrer writes it back into the same setting and saves
' it.
Imports Support

Namespace NORMENIA
Public Class FrmFrequence
    Dim listeFrequence As New List(Of Integer)
    Dim index   as Integer
    Friend         _mode As Integer
    Dim      _Frequence As Integer
    Public ReadOnly Property Frequence As Integer
        Get
            Return _Frequence
        End Get
    End Property
    Sub New()         
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().        
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If _mode = 3 Then
            _Frequence = SettingsModule.Settings.TailleSweep
            lblFrequence.Text = SettingsModule.Settings.TailleSweep.ToString
        ElseIf _mode = 1 Then
            _Frequence = CInt(Val(SettingsModule.Settings.FreqAbat))
            lblFrequence.Text = SettingsModule.Settings.FreqAbat
        ElseIf _mode = 2 Then
            _Frequence = CInt(Val(SettingsModule.Settings.FreqTrans))
            lblFrequence.Text = SettingsModule.Settings.FreqTrans
        Else
            _Frequence = SettingsModule.Settings.Frequence
            lblFrequence.Text = SettingsModule.Settings.Frequence
        End If

        ' The list holds 5, 10, 12, then 15 to 250 in steps of 5, which is 51 entries in all.
        listeFrequence.Add(5)
        listeFrequence.Add(10)
        listeFrequence.Add(12)
        For i = 3 To 50
            listeFrequence.Add(i * 5)
        Next
        ' A value that is not in the list gives -1, so the first plus or minus press lands on 5.
        index = listeFrequence.IndexOf(_Frequence)
    End Sub

    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        ' In mode 3 the value moves by one instead of following the list.
        If _mode = 3 Then
            ' From 19 one press gives 20, and further presses leave it at 20.
            If _Frequence < 20 Then
                _Frequence += 1
            End If
            lblFrequence.Text = _Frequence
        Else
            ' Clamping keeps index inside the list, so presses past either end repeat 250 or 5.
            index = Math.Min(index + 1, listeFrequence.Count - 1)
            _Frequence = listeFrequence(index)
            lblFrequence.Text = _Frequence

        End If

    End Sub

    Private Sub btnMoins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoins.Click
        If _mode = 3 Then
            ' From 3 one press gives 2, and 2 is the lowest value this button reaches.
            If _Frequence >= 3 Then
                _Frequence -= 1
            End If
            lblFrequence.Text = _Frequence
        Else
            index = Math.Max(index - 1, 0)
            _Frequence = listeFrequence(index)
            lblFrequence.Text = _Frequence

        End If


    End Sub

    Private Sub btnEnregistrer_Click(sender As System.Object, e As System.EventArgs) Handles btnEnregistrer.Click
        Select Case _mode
            Case 1
                SettingsModule.Settings.FreqAbat = _Frequence
            Case 2
                SettingsModule.Settings.FreqTrans = _Frequence
            Case 3
                SettingsModule.Settings.TailleSweep = _Frequence
            Case Else
                SettingsModule.Settings.Frequence = _Frequence
        End Select

        ' Only Enregistrer saves and returns OK. Annuler closes without changing the settings.
        SettingsModule.Settings.Save()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAnnuler_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
    End Sub
End Class
End Namespace
