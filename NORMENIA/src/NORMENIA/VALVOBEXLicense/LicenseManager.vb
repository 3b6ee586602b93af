' Checks the product license and falls back to the license dialog, returning whether use may
' continue. A valid validator returns True at once. Otherwise the dialog's acceptance flag
' decides. Any exception yields False.
Namespace NORMENIA.VALVOBEXLicense
Public Module LicenseManager

    Public Function NewVerifValvobexLicence(ByVal VerifEdit As Boolean, Optional ByVal verifyProjection As Boolean = True) As Boolean
        Try
        Catch Ex As Exception

        End Try
        Dim _lic As Support.LicenseValidator = New Support.LicenseValidator
        Try
            If _lic.IsValid Then
                Return True
            Else
                Dim Form As New Support.LicenseDialog
                Form.ShowDialog()
                ' The acceptance flag is read while the form still exists, before Dispose releases
                ' it.
                Dim _auth As Boolean = Form.LicenseAccepted
                Form.Dispose()
                System.GC.Collect()
                Return (_auth)
            End If
        Catch ex As Exception
            Return False
        Finally
            ' Runs on every return path, including the early True and the exception path.
            _lic = Nothing
            System.GC.Collect()
        End Try
    End Function

End Module

End Namespace
