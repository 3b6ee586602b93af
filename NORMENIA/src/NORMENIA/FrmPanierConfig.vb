' Lets the user edit basket settings and choose the current operator. The constructor fills the
' controls from Settings, where the operator list is one "/"-separated string. Adding an operator
' rewrites that string in Settings straight away. Save copies the other fields back and calls
' Settings.Save before closing, while Cancel only closes.
Imports Support

Namespace NORMENIA
Public Class FrmPanierConfig

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.numBasketVolume.Controls.Item(0).Visible = False

        ' An empty Operateur setting splits into one empty string, which becomes a blank entry in
        ' the list.
        Dim tableaudeItems As String() = Split(Settings.Operateur, "/")
        For Each item As String In tableaudeItems
            Me.cboOperator.Items.Add(item)
        Next
        Me.cboOperator.Text = Settings.OperateurEnCours


        Me.numBasketVolume.Value = Settings.PanierBasketVolume
        Me.txtBlockNumber.Text = Settings.PanierBlockNumber
        Me.txtSector.Text = Settings.PanierSector
        Me.txtContractor.Text = Settings.PanierContractor
    End Sub

    Private Sub FrmPrinterConfig_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub btnShowKeyboard_Click(sender As System.Object, e As System.EventArgs) Handles btnShowKeyboard.Click
        Try
            Dim TouchScreenKeyboardPath As String = "C:\Windows\System32\osk.exe"

            Dim myRedirect As Long = 0
            ' The WOW64 file-system redirection is turned off so that a 32-bit process finds the
            ' 64-bit osk.exe in System32.
            SystemHelper.Wow64DisableWow64FsRedirection(myRedirect)

            Try
                Dim g_HKBProcess As Process = Process.Start(TouchScreenKeyboardPath)
            Finally
                ' This runs in Finally, so redirection is restored even when Process.Start throws.
                RevertFsRedirection(myRedirect)
            End Try
            ' Focus goes back to the volume field so the on-screen keyboard types into it.
            Dim setfocus As Boolean = Me.numBasketVolume.Focus()

        Catch ex As Exception
            If Settings.UseFrench Then
                MsgBox("Erreur lors de l'affichage du clavier à l'écran... Controler qu'un lecteur de DVD est présent sur l'ordinateur.")
            Else
                MsgBox("Error opening on screen keyboard")
            End If

        End Try
    End Sub


    Private Sub BtnAddOperator_Click(sender As System.Object, e As System.EventArgs) Handles BtnAddOperator.Click
        Try
            Dim operatorName As String = InputBox(LocalizedStrings.ajouterElementListe, LocalizedStrings.ajouterElementListe)
            ' InputBox returns an empty string on Cancel, so nothing is added. Contains matches
            ' exact, case-sensitive text.
            If operatorName.Trim() <> "" AndAlso Not Me.cboOperator.Items.Contains(operatorName) Then
                Dim resultAdd As Integer = Me.cboOperator.Items.Add(operatorName)
                ' The whole list is rewritten "/"-joined, so a name containing "/" comes back as
                ' two entries.
                Settings.Operateur = String.Join("/", Me.cboOperator.Items.OfType(Of String)().ToArray())
            End If
        Catch ex As Exception
        End Try



    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click

        ' Convert.ToInt32 rounds a Decimal half to even, so 2.5 becomes 2.
        Settings.PanierBasketVolume = Convert.ToInt32(Me.numBasketVolume.Value)
        Settings.PanierBlockNumber = Me.txtBlockNumber.Text
        Settings.PanierSector = Me.txtSector.Text
        Settings.OperateurEnCours = Me.cboOperator.Text
        Settings.PanierContractor = Me.txtContractor.Text
        Settings.Save()
        Me.Close()
    End Sub

    Private Sub btnAnnuler_Click(sender As System.Object, e As System.EventArgs) Handles btnAnnuler.Click
        ' Operators added with BtnAddOperator have already changed Settings.Operateur before this
        ' point.
        Me.Close()
    End Sub
End Class
End Namespace
