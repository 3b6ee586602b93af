' Lets the user pick a start weekday and hour, plus an optional end, in this week or the previous
' one, and stores them as formatted date text in the two Friend fields for the caller to read
' after closing, or empty text on quit.
Namespace NORMENIA
Public Class FrmZoomTo
    Friend _startDateText As String
    Friend _endDateText As String

    Private Sub FrmZoomTo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Monday maps to index 0 and Sunday to 6.
        CboDebut.SelectedIndex = (Now.DayOfWeek + 6) Mod 7
        CboFin.SelectedIndex = (Now.DayOfWeek + 6) Mod 7
        For i = 1 To 24
            CboHDeb.Items.Add(i)
            CboHFin.Items.Add(i)
        Next
        CboHDeb.SelectedIndex = 0
        ' The lists hold hours 1 to 24, so index 0 is hour 1; the zoom handler adds 1 back.
        CboHFin.SelectedIndex = 23
    End Sub

    Private Sub ButZoomTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButZoomTo.Click
        Dim laDeb As Date = ZoomDate(CboDebut.SelectedIndex + 1, CboHDeb.SelectedIndex + 1)
        ' With no end chosen, the range runs to one day past now.
        Dim laFin As Date = Now.AddDays(1)
        If RadFin.Checked Then
            laFin = ZoomDate(CboFin.SelectedIndex + 1, CboHFin.SelectedIndex + 1)
        End If
        _startDateText = laDeb.ToString("yyyy-MM-dd HH:mm:ss")
        _endDateText = laFin.ToString("yyyy-MM-dd HH:mm:ss")
        Close()
        GC.Collect()
    End Sub
    Private Function ZoomDate(ByVal xDay As Integer, ByVal xHour As Integer) As Date
        Try
            Dim temp As Date = Now
            If RadThisWeek.Checked Then
                ' Days count Monday as 1 and Sunday as 7. On a Wednesday (3), xDay 1 moves back 2
                ' days to Monday. Minutes and seconds stay those of Now, and hour 24 rolls into
                ' the next day.
                temp = temp.AddDays(xDay - ((Now.DayOfWeek + 6) Mod 7 + 1))
                temp = temp.AddHours(xHour - Now.Hour)
            Else
                ' This goes one week further back: on a Wednesday, xDay 1 moves back 9 days to the
                ' previous Monday.
                temp = temp.AddDays(xDay - (((Now.DayOfWeek + 6) Mod 7 + 1) + 7))
                temp = temp.AddHours(xHour - Now.Hour)
            End If
            Return temp
        Catch ex As Exception
            Return Now.AddHours(-8)
        End Try
    End Function

    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        _startDateText = ""
        _endDateText = ""
        Close()
        GC.Collect()
    End Sub
End Class
End Namespace
