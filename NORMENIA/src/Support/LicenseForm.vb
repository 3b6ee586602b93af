' Shows the product key, version and license status, lets the user confirm a serial number, and
' opens web and mail links. On load, the product key box gets the validator's machine code. If the
' license guard reports a license, the expected license is shown read-only and the numpad button
' is hidden; otherwise a prompt text is shown and the numpad is offered. OK writes the serial
' field into the settings and saves them before closing.
Namespace Support
Friend Class LicenseForm
    Inherits System.Windows.Forms.Form
    Private Shared licenseState As Boolean
    ''' <summary>
    ''' Read from the stored application settings through GetSetting when the form instance is
    ''' created, with the fourth argument as the default value.
    ''' </summary>
    Dim savedLicence As String = GetSetting(ResourceStrings.GetString(11590), ResourceStrings.GetString(11605), ResourceStrings.GetString(11618), ResourceStrings.GetString(11627))

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        SettingsModule.Settings.NoSerie = TxtNoserie.Text
        ' The settings are saved before the form closes, so the new serial number is kept.
        SettingsModule.Settings.Save()
        Me.Close()
    End Sub

    Private Sub LicenseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SettingsModule.Settings.UseVirtualKB Then
            ' Any failure while attaching the virtual keyboard is ignored, so the form still
            ' loads.
            Try
                TouchKeyboard.TouchKeyboard.HandleForm(Me)
            Catch ex As Exception

            End Try
        End If

        ' An exception in any later step is shown in a message box, and the fields set before it
        ' keep their values.
        Try
            Dim guard As LicenseGuard = LicenseGuard.GetInstance()
            TxtProduct.Text = guard.GetFormattedKey()

            Dim validator = New LicenseValidator()

            lblVersion.Text = Replace(SettingsModule.Settings.NORMENIA_Version, ResourceStrings.GetString(11418), "Version ")

            lblDate.Text = SettingsModule.Settings.Date_Version

            'licence 
            Dim formattedKey As String = FormatKey(validator.MachineCode)
            ' This replaces the text set from the guard's formatted key a few lines above.
            TxtProduct.Text = formattedKey

            If guard.EnsureLicensed() Then
                TxtSaveLicence.Text = FormatKey(validator.ExpectedLicense)
                TxtSaveLicence.ReadOnly = True
                ButKeyBoard.Visible = False
            Else
                TxtSaveLicence.Text = ResourceStrings.GetString(11450)
                ButKeyBoard.Visible = True
            End If

            TxtNoserie.Text = SettingsModule.Settings.NoSerie

            Dim b As Boolean = CheckSavedLicence(savedLicence)
            'end licence

            TxtNoserie.Text = SystemHelper.GetMachineSerial()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function CheckSavedLicence(ByVal licence As String) As Boolean

        Return False

    End Function

    'Help to get a string to display licence number with separator
    Private Function FormatKey(ByVal key As String) As String
        Dim parts As New ArrayList
        Dim result As String = ""
        ' Keys shorter than 12 characters give an empty string, and characters after the twelfth
        ' are dropped, so "ABCDEFGHIJKLMN" becomes "ABC-DEF-GHI-JKL".
        If key.Length < 12 Then
            Return ""

        End If
        parts.Add(key.Substring(0, 3))
        parts.Add(key.Substring(3, 3))
        parts.Add(key.Substring(6, 3))
        parts.Add(key.Substring(9, 3))

        result = parts.Item(0).ToString & "-" & parts.Item(1).ToString & "-" & parts.Item(2).ToString & "-" & parts.Item(3).ToString
        Return result

    End Function

    Private Sub LinkWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkWebSite.LinkClicked
        ' Process.Start hands the resource text to the shell, which opens it with the default
        ' handler.
        Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(ResourceStrings.GetString(11480))
    End Sub

    Private Sub LabAdres_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub LinkEmail_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkEmail.LinkClicked
        Dim proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(ResourceStrings.GetString(11515))
    End Sub

    Private Sub ButKeyBoard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButKeyBoard.Click
        ' The numpad is tied to the license text box.
        OnScreenNumpadHelper.ShowNumpadFor(TxtSaveLicence, Nothing)
    End Sub

End Class
End Namespace
