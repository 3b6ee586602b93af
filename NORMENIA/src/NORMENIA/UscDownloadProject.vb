' Shows one project as a button labelled with its name. A click raises btnDownloadProjetClick with
' a DownloadProjectClickEventArgs holding the project name and URL, and the host handles the
' download. The host then sets ProjectDownloaded, which shows or hides a label. Name and URL are
' fixed at construction.
Namespace NORMENIA
Public Class UscDownloadProject

    Public Sub New(projectName As String, url As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If projectName = "" Then
            ' VB's = treats Nothing as equal to "", so both a null and an empty name throw here,
            ' and the URL check below works the same way.
            Throw New ArgumentNullException
        End If
        If url = "" Then
            Throw New ArgumentNullException
        End If
        _ProjectName = projectName
        _Url = url

        btnDownloadProject.Text = _ProjectName
    End Sub
    Private _ProjectName As String
    Private _Url As String

    Public Event btnDownloadProjetClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _ProjectDownloaded As Boolean
    Public Property ProjectDownloaded As Boolean
        Get
            ' The flag is kept in its own field; the label only shows it.
            Return _ProjectDownloaded
        End Get
        Set(value As Boolean)
            _ProjectDownloaded = value
            ' The label's visibility follows the flag, so setting False hides it again.
            lblProjetTelecharge.Visible = value
        End Set
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return _ProjectName
        End Get
    End Property

    Public ReadOnly Property Url As String
        Get
            Return _Url
        End Get
    End Property
    Private Sub btnDownloadProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownloadProject.Click


        ' The sender is this control rather than the button, so a handler can set
        ' ProjectDownloaded on it.
        RaiseEvent btnDownloadProjetClick(Me, New DownloadProjectClickEventArgs(_ProjectName, _Url))

    End Sub



    Public Class DownloadProjectClickEventArgs
        Inherits EventArgs

        Public Sub New(projectName As String, url As String)
            ' These checks repeat the constructor's, so event arguments built elsewhere can't
            ' carry an empty or null name or URL either.
            If projectName = "" Then
                Throw New ArgumentNullException
            End If
            If url = "" Then
                Throw New ArgumentNullException
            End If
            _Url = url
            _ProjectName = projectName

        End Sub

        Private _ProjectName As String
        Private _Url As String

        Public ReadOnly Property ProjectName As String
            Get
                Return _ProjectName
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return _Url
            End Get
        End Property
    End Class


End Class
End Namespace
