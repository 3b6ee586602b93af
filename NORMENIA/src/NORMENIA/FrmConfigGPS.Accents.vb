Imports System.Globalization
Imports System.Text

Namespace NORMENIA
Partial Public Class FrmConfigGPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps accented letters to their plain letter ("é" to "e", "Ç" to "C") so a machine id keeps
    ''' to plain characters. Other characters are kept, and a text already plain comes back the
    ''' same, so the TextChanged handler that calls this settles at once.
    ''' </summary>
    Private Function RemoveAccents(ByVal text As String) As String
        Dim result As New StringBuilder
        For Each c As Char In text.Normalize(NormalizationForm.FormD)
            If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then result.Append(c)
        Next
        Return result.ToString().Normalize(NormalizationForm.FormC)
    End Function

End Class
End Namespace
