' Asks the user for a license key, checks it through the shared LicenseGuard instance, and reports
' the outcome to the caller through LicenseAccepted and DialogResult. When the form loads, it
' shows the formatted key from that same instance. Before validation, dashes are stripped from the
' typed key. Messages are shown in French or English depending on Settings.UseFrench. Link labels
' open external handlers, and a button brings up an on-screen numpad for the key field.
Namespace Support
Friend Class LicenseDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller reads this after the dialog closes; it becomes True only after a successful key
    ''' check.
    ''' </summary>
    Friend LicenseAccepted As Boolean = False

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private Sub btnAnnuler_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAnnuler.Click
        ' A Cancel result together with LicenseAccepted set to False lets the caller treat closing
        ' the dialog as a refusal.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        LicenseAccepted = False
        Me.Close()
  End Sub


  Private Sub btnEnregistrer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEnregistrer.Click

        Dim strTemp As String
        ' Dashes are removed, so "ABCD-1234" and "ABCD1234" reach ValidateKey as the same string.
        strTemp = Replace(txtNumLicense.Text, "-", "")
        Dim tLicense As LicenseGuard = LicenseGuard.GetInstance()

        If tLicense.ValidateKey(strTemp) = True Then

            If Settings.UseFrench Then
                MsgBox("Merci d'avoir enregistré le produit." & vbCrLf & "Profitez bien de votre expérience avec " & Settings.NORMENIA_Version, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                MsgBox("Thank you for registering your product." & vbCrLf & "Enjoy your experience with " & Settings.NORMENIA_Version, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
            LicenseAccepted = True
            ' For a form shown with ShowDialog, setting DialogResult closes it and returns OK to
            ' the caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Else

            If Settings.UseFrench Then
                MsgBox("Fausse clé." & vbCrLf & "Veuillez entrer un numéro valide.", MsgBoxStyle.Exclamation, Settings.NORMENIA_Version)
            Else
                MsgBox("False license." & vbCrLf & "Please enter a valid number.", MsgBoxStyle.Exclamation, Settings.NORMENIA_Version)
            End If
            ' DialogResult is not set here, unlike the success path.
            LicenseAccepted = False

        End If

    End Sub

    Private Sub Form_Register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim tLicense As LicenseGuard = LicenseGuard.GetInstance()

        Me.lblNumProduit.Text = tLicense.GetFormattedKey()

    End Sub

  Private Sub LinkWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkWebSite.LinkClicked
    Dim webAddress As String
    webAddress = "http://www.vendor.example"
    System.Diagnostics.Process.Start(webAddress)

  End Sub

    Private Sub LinkCourriel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkCourriel.LinkClicked
        Dim emailProc As Process = System.Diagnostics.Process.Start("mailto:contact@vendor.example")
    End Sub

    Private Sub ButKBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButKBoard.Click

        OnScreenNumpadHelper.ShowNumpadFor(txtNumLicense, Nothing)

    End Sub
End Class
End Namespace
