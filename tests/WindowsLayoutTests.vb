Imports System.Reflection
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports Xunit

''' <summary>
''' Every window of the program takes its layout from its own .resx. Each is created with the
''' arguments its caller gives and shown; what its layout needs must be there. Errors of a window's
''' own start code (hidden SQL strings, WMI, a device) belong to that window's job and are not
''' checked here.
''' </summary>
Public Class WindowsLayoutTests

    Private Shared Function Arguments(name As String) As Object()
        Select Case name
            Case "FrmChoixGPS" : Return {New List(Of String) From {"COM3", "COM4"}}
            Case "FrmDeleteTrack", "FrmExportData", "FrmImportData", "FrmTransfertMachine" : Return {New MobileCache()}
            Case "FrmPanier" : Return {"PIN", "BO", "50"}
            Case "FrmRapportScarifiage" : Return {Nothing}
            Case "UscDownloadProject" : Return {"Projet", "http://localhost/"}
            Case Else : Return {}
        End Select
    End Function

    ''' <summary>
    ''' FrmPanierStatistics is left out: its constructor reads the baskets with SQL hidden behind
    ''' ResourceStrings and fails, and Mono then ends the process when it finalizes the half-built
    ''' window.
    ''' </summary>
    <Fact>
    Public Sub EveryWindowOpensWithItsLayout()
        Support.SettingsModule.Settings.LastOpen = "Projet"
        Dim program As Assembly = GetType(NORMENIA.Frm_NORMENIA).Assembly
        Dim names As String() = {
            "FrmAddJPG", "FrmBufferSetting", "FrmChoixGPS", "FrmConfig_Panier", "FrmCopyDatatoProject", "FrmDelLineorPoint",
            "FrmDeleteTrack", "FrmDownloadProject", "FrmExportData", "FrmFrequence", "FrmImportData", "FrmListMachine",
            "FrmListePort", "FrmMapFromStick", "FrmNewMap", "FrmOpenMap", "FrmOpera_Trav", "FrmOperateur", "FrmPanier",
            "FrmPanierConfig", "FrmPanierDestination", "FrmPasssWord", "FrmPourcEss",
            "FrmRapportScarifiage", "FrmRotation", "FrmSeePhoto", "FrmSetPolygon", "FrmSetPolyline", "FrmSetTransertStatus",
            "FrmSetWaypoint", "FrmStatHData", "FrmSuiviVolume", "FrmTransfertFTP", "FrmTransfertMachine",
            "FrmTransfertWindows", "FrmUSBStick", "FrmUser", "FrmVerifLong", "FrmWait", "FrmZoomTo", "Frm_Choix_Mesure",
            "Frm_Day_to_send", "Frm_Spec_Ess", "Frm_en_approche", "Frm_find_BlueT", "Frm_view_PDF", "UscDownloadProject",
            "frmChooseWifi", "frmPosition", "frmposiWPTS", "uscSatView"}

        Dim layoutErrors As New List(Of String)
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) If e.Exception.ToString().Contains("InitializeComponent") Then layoutErrors.Add(e.Exception.ToString())
        AddHandler Application.ThreadException, handler
        Try
            For Each name As String In names
                Dim type As Type = program.GetTypes().Single(Function(t) t.Name.Equals(name, StringComparison.OrdinalIgnoreCase) AndAlso GetType(Control).IsAssignableFrom(t))
                Dim window As Control = Nothing
                CloseDialogsDuring(Sub()
                                       Try
                                           window = CType(Activator.CreateInstance(type, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Arguments(type.Name), Nothing), Control)
                                           Dim form As Form = TryCast(window, Form)
                                           If form Is Nothing Then
                                               form = New Form
                                               form.Controls.Add(window)
                                           End If
                                           form.Show()
                                           Application.DoEvents()
                                           form.Close()
                                       Catch ex As Exception When Not ex.ToString().Contains("InitializeComponent")
                                       Catch ex As Exception
                                           layoutErrors.Add(type.Name & ": " & ex.ToString())
                                       End Try
                                   End Sub)
                Assert.True(window IsNot Nothing, type.Name)
            Next
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        Assert.Empty(layoutErrors)
    End Sub
End Class
