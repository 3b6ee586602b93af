' Lists the feature services that the configured ArcGIS Online user owns, and downloads a chosen
' one as an offline mobile cache. On load, a ServerCatalog fetches the service list
' asynchronously, and its completion handler adds one UscDownloadProject per service to the flow
' panel. A click on one of those controls starts a FeatureServiceReplicaManager in two
' asynchronous steps: InitializeAsync, then CreateReplicaAsync from the first completion handler.
' The second completion handler registers the replica and writes the service url beside the cache.
' Every download control stays disabled from the start of a download until either step ends, so
' only one replica manager is alive at a time.
Imports ESRI.ArcGIS.Mobile.CatalogServices
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports System.IO
Imports System.Net
Imports Support

Namespace NORMENIA
Public Class FrmDownloadProject

    Private WithEvents _serverCatalog As ServerCatalog
    ''' <summary>
    ''' Running total of the heights of the controls added so far, used as the Top of the next
    ''' control, starting at 0.
    ''' </summary>
    Private programaticVertcPosition As Integer = 0
    Private mapButtonsKeys As New Dictionary(Of Button, String)
    ''' <summary>
    ''' The control whose button started the current download; CreateReplicaAsyncCompleted reads it
    ''' to mark the project as downloaded.
    ''' </summary>
    Private uscClicked As UscDownloadProject
    Private _featureCache As MobileCache
    ''' <summary>
    ''' Manager for the download in progress, or Nothing when idle; WithEvents lets its completion
    ''' events drive the two-step chain.
    ''' </summary>
    Private WithEvents _featureServiceReplicaManager As FeatureServiceReplicaManager

    Private Sub FrmDownloadProject_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim credential As New TokenCredential(SettingsModule.Settings.arcgisOnlineUser, SettingsModule.Settings.arcgisOnlinePassword)
        Dim myCredential As New NetworkCredential(SettingsModule.Settings.arcgisOnlineUser, SettingsModule.Settings.arcgisOnlinePassword)
        Dim servicesUrl As String = String.Format("https://www.arcgis.com/sharing/rest/content/users/{0}", SettingsModule.Settings.arcgisOnlineID)

        Try
            ' If building the catalog throws, the form closes and returns before
            ' GetServicesInfoAsync is called on Nothing.
            _serverCatalog = New ServerCatalog(servicesUrl)
            _serverCatalog.TokenCredential = credential
            _serverCatalog.Credentials = myCredential
        Catch error1 As Exception
            MsgBox(LocalizedStrings.impossibleObtenirListeServices & vbCrLf & error1.Message, MsgBoxStyle.Critical)
            Me.Close()
            Exit Sub
        End Try

        'launch async operation
        _serverCatalog.GetServicesInfoAsync()
        lblStatus.Text = LocalizedStrings.telechargementListeServices
        ' Marquee style because the asynchronous call reports no amount of progress.
        ChangeProgressBarToInitialState()

    End Sub

    Private Sub ChangeProgressBarToInitialState()
        ProgressBar1.Style = ProgressBarStyle.Marquee

    End Sub

    Private Sub ChangeProgressBarToFinalState()
        ProgressBar1.Style = ProgressBarStyle.Continuous

    End Sub

    'Downloading of list of services
    Private Sub _serverCatalog_GetServicesInfoAsyncCompleted(sender As Object, e As AsyncRequestCompletedEventArgs(Of ServiceFolder)) Handles _serverCatalog.GetServicesInfoAsyncCompleted

        ' A failed listing leaves nothing to choose from, so the form closes.
        If e.Error IsNot Nothing Then
            MsgBox(LocalizedStrings.impossibleObtenirListeServices & vbCrLf & e.Error.Message, MsgBoxStyle.Critical)
            Me.Close()
            Exit Sub
        End If

        ' One control is added per service, in the order the result gives them.
        For Each serviceInfo As ServiceInfo In e.Result.Services
            CreateUscAddMap(serviceInfo)
        Next
        lblStatus.Text = ""
        ChangeProgressBarToFinalState()
    End Sub

    Private Sub CreateUscAddMap(s As ServiceInfo)

        Dim usc As New UscDownloadProject(s.Name, s.Url)
        usc.Anchor = AnchorStyles.Top
        usc.Margin = New Padding(0)
        ' Centres the control on the form; a 600-pixel form and a 400-pixel control give Left 100.
        usc.Left = CInt((Me.Width / 2) - (usc.Width / 2))
        usc.Top = programaticVertcPosition
        AddHandler usc.btnDownloadProjetClick, AddressOf Me.DownloadProjetButtonClickHandler

        Me.FlowLayoutPanel1.Controls.Add(usc)
        programaticVertcPosition += usc.Height

        'check if map already downloaded
        Dim mapDirectory As String = IO.Path.Combine(SettingsModule.Settings.downloadedProjectsFolder, s.Name)
        ' A project counts as downloaded only when a folder named after the service exists; the
        ' folder's contents are not checked.
        If System.IO.Directory.Exists(mapDirectory) Then
            usc.ProjectDownloaded = True
        End If
    End Sub

    Private Sub DownloadProjetButtonClickHandler(sender As UscDownloadProject, e As UscDownloadProject.DownloadProjectClickEventArgs)
        uscClicked = sender
        DownloadProjet(e.Url, e.ProjectName)
    End Sub

    Private Sub DownloadProjet(mapServiceURL As String, MapServiceName As String)
        'create folder
        If System.IO.Directory.Exists(SettingsModule.Settings.downloadedProjectsFolder) = False Then
            System.IO.Directory.CreateDirectory(SettingsModule.Settings.downloadedProjectsFolder)
        End If
        ' The cache folder and the xml file are both named after the service, which
        ' CreateReplicaAsyncCompleted relies on when it writes the file.
        Dim projectFolder As String = IO.Path.Combine(SettingsModule.Settings.downloadedProjectsFolder, MapServiceName)

        'local offline .xml database file location
        Dim mapFilePath As String = IO.Path.Combine(projectFolder, MapServiceName & ".xml")

        Dim featureCache As New MobileCache(projectFolder)

        ' On an existing cache, No leaves it untouched, while Yes deletes both the cache and its
        ' xml file before a fresh replica is made.
        If (featureCache.CacheExists) Then
            Dim mess As String = LocalizedStrings.projetExisteDeja
            If MsgBox(mess, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            Else
                featureCache.DeleteCache()
                If System.IO.File.Exists(mapFilePath) Then System.IO.File.Delete(mapFilePath)
            End If
        End If

        Dim credential As New TokenCredential(SettingsModule.Settings.arcgisOnlineUser, SettingsModule.Settings.arcgisOnlinePassword)

        ' Disposes any earlier manager so that its events cannot reach the handlers of the new
        ' one.
        If _featureServiceReplicaManager IsNot Nothing Then
            _featureServiceReplicaManager.Dispose()
            _featureServiceReplicaManager = Nothing
        End If

        _featureServiceReplicaManager = New FeatureServiceReplicaManager()
        _featureServiceReplicaManager.TokenCredential = credential
        _featureServiceReplicaManager.Url = mapServiceURL
        _featureServiceReplicaManager.MobileCache = featureCache

        ' Returns at once; the download continues in InitializeAsyncCompleted.
        _featureServiceReplicaManager.InitializeAsync()

        ChangeProgressBarToInitialState()
        lblStatus.Text = LocalizedStrings.telechargementProjet
        ' Disabling the controls stops a second click from replacing the manager and uscClicked
        ' mid-download.
        DisableAllUsc()

    End Sub

    Private Sub _featureServiceReplicaManager_InitializeAsyncCompleted(sender As FeatureServiceReplicaManager, e As AsyncRequestCompletedEventArgs(Of Boolean)) Handles _featureServiceReplicaManager.InitializeAsyncCompleted
        ' On failure the manager is dropped and the form returns to its idle state, so another
        ' project can be tried.
        If e.Error IsNot Nothing Then
            MsgBox(LocalizedStrings.erreurTelechargementProjet & vbCrLf & e.Error.Message, MsgBoxStyle.Critical)
            _featureServiceReplicaManager.Dispose()
            _featureServiceReplicaManager = Nothing
            ChangeProgressBarToFinalState()
            lblStatus.Text = ""
            EnableAllUsc()
            Exit Sub
        End If
        _featureServiceReplicaManager.CreateReplicaAsync()
    End Sub

    Private Sub _featureServiceReplicaManager_CreateReplicaAsyncCompleted(sender As FeatureServiceReplicaManager, e As AsyncRequestCompletedEventArgs(Of System.Collections.Generic.IDictionary(Of Integer, FeatureServiceReplicaResults))) Handles _featureServiceReplicaManager.CreateReplicaAsyncCompleted
        ' An invalid cache has its storage folder deleted recursively, and the clicked control is
        ' not marked as downloaded.
        If sender.MobileCache.IsValid = False Then
            MsgBox(LocalizedStrings.erreurTelechargementProjet, MsgBoxStyle.Critical)
            If Directory.Exists(sender.MobileCache.StoragePath) Then Directory.Delete(sender.MobileCache.StoragePath, True)
        Else
            ' Register the current replica so it syncs to the server
            sender.MobileCache.Open()
            ' The cache is opened for registration and closed in Finally, so it is closed even if
            ' RegisterReplica throws.
            Try
                If Not _featureServiceReplicaManager.IsRegistered Then
                    Dim isRegistered As Boolean = _featureServiceReplicaManager.RegisterReplica()
                End If
            Finally
                sender.MobileCache.Close()
            End Try

            uscClicked.ProjectDownloaded = True
        End If

        'write the service url to a file so we can find it later
        If sender.MobileCache.IsValid Then
            ' The file name repeats the last folder of the storage path, so a path ending in
            ' Parcels gives Parcels\Parcels.xml, the same path DownloadProjet deletes before a
            ' re-download.
            Dim xmlFile As String = IO.Path.Combine(sender.MobileCache.StoragePath, IO.Path.GetFileName(sender.MobileCache.StoragePath) & ".xml")
            Using sw As StreamWriter = File.CreateText(xmlFile)
                sw.WriteLine(sender.Url)
            End Using
        End If

        ' The manager is disposed whatever the outcome, returning the form to idle.
        _featureServiceReplicaManager.Dispose()
        _featureServiceReplicaManager = Nothing

        ChangeProgressBarToFinalState()
        lblStatus.Text = ""
        EnableAllUsc()
    End Sub

    Private Sub FrmDownloadProject_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing mid-download disposes the manager, so none of its work outlives the form.
        If _featureServiceReplicaManager IsNot Nothing Then
            _featureServiceReplicaManager.Dispose()
            _featureServiceReplicaManager = Nothing
        End If
    End Sub

    Private Sub EnableAllUsc()
        For Each cont As Control In Me.FlowLayoutPanel1.Controls
            ' Select Case True picks only the UscDownloadProject children and leaves other panel
            ' controls as they are.
            Select Case True
                Case TypeOf cont Is UscDownloadProject
                    cont.Enabled = True
            End Select
        Next
    End Sub

    Private Sub DisableAllUsc()
        For Each cont As Control In Me.FlowLayoutPanel1.Controls
            Select Case True
                Case TypeOf cont Is UscDownloadProject
                    cont.Enabled = False
            End Select
        Next
    End Sub

End Class
End Namespace
