' Dialog that records the user's transfer-status choice: each button sets either the Cancel flag
' or Value and closes the form, and callers read them afterwards.
Namespace NORMENIA
Public Class FrmSetTransertStatus
    Private _Cancel As Boolean = False
    ''' <summary>
    ''' Stays Nothing after Annuler or when the window is closed directly; closing directly also
    ''' leaves Cancel False.
    ''' </summary>
    Private _Value As String
    Public Sub New()
        InitializeComponent()

    End Sub
    Public ReadOnly Property Cancel As Boolean
        Get
            Return _Cancel
        End Get
    End Property
    Public ReadOnly Property Value As String
        Get
            Return _Value
        End Get
    End Property



    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        _Cancel = True
        Me.Close()
    End Sub

    Private Sub btnVisite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisite.Click
        _Value = "VISITE"
        Me.Close()
    End Sub

    Private Sub btnNonVisite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNonVisite.Click
        _Value = "NON_VISITE"
        Me.Close()
    End Sub
End Class
End Namespace
