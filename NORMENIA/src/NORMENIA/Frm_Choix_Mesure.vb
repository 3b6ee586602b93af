' Dialog letting the user choose GPS or manual input; the caller reads GpsSelected once the form
' closes.
Imports System.Windows.Forms

Namespace NORMENIA
Public Class Frm_Choix_Mesure
    Friend GpsSelected As Boolean


    ''' <summary>
    ''' Reset on each load so that closing the form without either button reports the same value as
    ''' the manual choice.
    ''' </summary>
    Private Sub Frm_Choix_Mesure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GpsSelected = False
    End Sub

    Private Sub ButFromGPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButFromGPS.Click
        GpsSelected = True
        Me.Close()
        System.GC.Collect()
    End Sub

    Private Sub ButManuel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButManuel.Click
        GpsSelected = False
        Me.Close()
        System.GC.Collect()
    End Sub

End Class
End Namespace
