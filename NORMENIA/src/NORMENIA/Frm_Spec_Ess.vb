Namespace NORMENIA
Public Class Frm_Spec_Ess

    ''' <summary>
    ''' Must be filled by the caller before the form is shown. Load reads its length, and an empty
    ''' array gives no buttons.
    ''' </summary>
    Friend _pages() As String
    ''' <summary>
    ''' Holds the clicked button's text, or "" after Quit. Closing with the window's X leaves it
    ''' unchanged.
    ''' </summary>
    Friend _selectedPage As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Frm_Spec_Ess_Load(sender As Object, e As EventArgs) Handles Me.Load

        Btn_populate()
        AutoScroll = True

    End Sub

    Private Sub Btn_populate()
        ' Ajoute un bouton par exclusif
        Dim exclusifList() As String = _pages
        Dim nbButParLigne As Integer = 4
        ' Rows needed at 4 buttons per line, rounded up: 9 values give 3 rows.
        Dim nbLignes As Integer = Math.Ceiling(exclusifList.Length / nbButParLigne)

        ' Dimensions des boutons
        Dim btnWidth As Integer = 100
        Dim btnHeight As Integer = 50
        Dim padding As Integer = 10
        Dim startX As Integer = 20
        Dim startY As Integer = 20

        Dim currentIndex As Integer = 0
        ' Columns are the outer loop, so values fill each column top to bottom: with 9 values
        ' column 0 gets items 0 to 2 and column 3 stays empty.
        For colonne As Integer = 0 To nbButParLigne - 1
            For ligne As Integer = 0 To nbLignes - 1
                If currentIndex < exclusifList.Length Then
                    Dim But As New Button()
                    But.Text = exclusifList(currentIndex)

                    ' Ici on fait les boucles pour placer les boutons en colonne... Avec la
                    ' fonction ligne*() pour chaque bouton geré, ça le descend en même tps !
                    But.Location = New Point(startX + colonne * (btnWidth + padding), startY + ligne * (btnHeight + padding))
                    But.Size = New Size(btnWidth, btnHeight)

                    ' Ajouter un gestionnaire d'événement
                    AddHandler But.Click, AddressOf OnButtonClick

                    Me.Controls.Add(But)

                    ' Passer à l'élément suivant
                    currentIndex += 1
                End If
            Next
        Next

    End Sub

    Private Sub OnButtonClick(sender As Object, e As EventArgs)
        ' Ici on prend cette valeur pour la passer dans le _selectedPage qui 
        ' sera utilisé par l'appel de la forme (onglet des données)
        Dim button As Button = CType(sender, Button)
        _selectedPage = button.Text
        Me.Close()
    End Sub


    Private Sub ButQuit_Click(sender As Object, e As EventArgs) Handles ButQuit.Click
        ' Ici on met une valeur "" pour être certain que c'est vide au cas ou
        ' il appele avec le petit "x" de fermeture
        _selectedPage = ""
        Me.Close()
        GC.Collect()
    End Sub

End Class
End Namespace
