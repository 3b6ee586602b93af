' Declares a form class where calling AllowCancellation or loading the form has no effect.
Namespace NORMENIA
Public Class FrmWait
    Public Sub AllowCancellation()
    End Sub

    Private Sub FrmWait_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
