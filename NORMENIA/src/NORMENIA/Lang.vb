Namespace NORMENIA
''' <summary>
''' Formats used for the text written into the work grid (Grdtravaux) and its archive files.
''' </summary>
Public NotInheritable Class Lang

    ''' <summary>
    ''' Date and time down to the second, year first. CDate reads this form back in any culture,
    ''' so a start time written with it gives the duration when the task ends.
    ''' </summary>
    Public Const FormatDate As String = "yyyy-MM-dd HH:mm:ss"

    ''' <summary>
    ''' Two decimals, as for a duration in minutes: 65.1167 gives "65.12" (the decimal separator
    ''' follows the current culture).
    ''' </summary>
    Public Const FormatDouble As String = "0.00"

    Private Sub New()
    End Sub

End Class
End Namespace
