Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports NORMENIA
Imports Xunit

''' <summary>
''' The main window, started as the program starts it, and a project opened behind the licence
''' check.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub MainWindowStartsWithToolbarAndMapAndCloses()
        Support.SettingsModule.Settings.UsePanier = True
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Application.DoEvents()

            Assert.True(main.ToolStrip1.Visible, "toolbar")
            Assert.Contains(main.But_Open, main.ToolStrip1.Items.Cast(Of ToolStripItem))
            Assert.Contains(main.MnuAction, main.ToolStrip1.Items.Cast(Of ToolStripItem))
            Assert.True(main.Map1.Visible, "map")
            Assert.True(main.Map1.Width > 0 AndAlso main.Map1.Height > 0)
            ' What the start sets going: the automatic save, and the controls that follow the
            ' settings (the basket button follows UsePanier).
            Assert.True(main.TimerautoSave.Enabled, "automatic save")
            Assert.True(main.ButAddVoyage.Visible, "basket")
        Finally
            main.Close()
        End Try
        Assert.True(main.IsDisposed)
    End Sub

    ''' <summary>
    ''' In data collection mode, a click at the camera button's place, where the volume button also
    ''' lies: the camera panel opens and its X gives the map back, and without a camera (opening a
    ''' project then hides ButCam) the volume window.
    ''' </summary>
    <Fact>
    Public Sub ClickAtTheCameraButtonsPlaceShowsTheCameraPanelOrWithoutACameraTheVolumeWindow()
        Support.SettingsModule.Settings.CollectData = True
        For Each camera As Boolean In {True, False}
            Dim main As New Frm_NORMENIA
            Try
                main.Show()
                If Not camera Then main.ButCam.Visible = False
                Application.DoEvents()
                Dim place As Rectangle = main.ButCam.Bounds
                Dim clicked As Button = CType(main.ButCam.Parent.GetChildAtPoint(New Drawing.Point(place.X + place.Width \ 2, place.Y + place.Height \ 2), GetChildAtPointSkip.Invisible), Button)
                Dim opened As New List(Of String)
                AnswerDialogsDuring(Sub() clicked.PerformClick(), Sub(f) opened.Add(f.GetType().Name))
                If camera Then
                    Assert.False(main.SpCont.Panel2Collapsed, "camera panel")
                    Assert.Empty(opened)
                    main.ButcloseCam.PerformClick()
                    Assert.False(main.SpCont.Panel1Collapsed, "map panel")
                Else
                    Assert.Equal({"FrmSuiviVolume"}, opened)
                End If
            Finally
                main.Close()
            End Try
        Next
        Support.SettingsModule.Settings.CollectData = False
    End Sub

    <Fact>
    Public Sub ProjectFromTheTemplateShowsItsLayersOnTheMap()
        Dim project As String = NewProject()

        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            OpenProjectBehindLicenceCheck(main, project)

            Assert.True(main.MobileCache1.IsOpen)
            Assert.Equal(1, main.Map1.MapLayers.Count)
            Dim layers As List(Of String) = main._valvobexMobileMap.GetListOfLayers().Select(Function(l) l.Name).ToList()
            Assert.Contains("wpts", layers)
            Assert.Contains("Traces", layers)
            Assert.Contains("Gps Trail", layers)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LicenceCheckRefusesWithoutAKey()
        Dim accepted As Boolean = True
        Dim dialogs As List(Of String) = CloseDialogsDuring(Sub() accepted = NORMENIA.VALVOBEXLicense.LicenseManager.NewVerifValvobexLicence(True, True))
        Assert.False(accepted)
        Assert.NotEmpty(dialogs)
    End Sub

    <Fact>
    Public Sub BasketTimerFailureGoesToTheCrashLogAndTheWindowStaysOpen()
        Support.SettingsModule.Settings.PathProjet = NewFolder()
        Support.SettingsModule.Settings.UsePanier = True
        Dim crashLog As String = Path.Combine(Support.SettingsModule.Settings.PathProjet, "CrashLog.txt")
        Dim timer As Timer = CType(GetType(Panier).GetProperty("_timer", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timer)
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Application.DoEvents()
            IO.File.Delete(crashLog)
            ' The basket count's SQL is a hidden string, so each tick of its timer fails.
            timer.Interval = 50
            Dim until As Date = Date.Now.AddSeconds(1)
            While Date.Now < until
                Application.DoEvents()
            End While
            Assert.False(main.IsDisposed)
            Assert.True(IO.File.Exists(crashLog), "crash log")
            Assert.Contains("Panier", IO.File.ReadAllText(crashLog))
        Finally
            timer.Interval = 60000
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsWindowOpensFromTheMainWindowsHandler()
        Support.SettingsModule.Settings.UseSettingPassWord = False
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim opened As List(Of String) = CloseDialogsDuring(Sub() CallPrivate(main, "ApplyMainFormSettings"))
            Assert.Contains("Paramètres", opened)
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResetPutsAChangedSettingBackToItsDefault()
        Dim projects As String = Support.SettingsModule.Settings.PathProjet
        Support.SettingsModule.Settings.IdMAchine = "VE2"
        Support.SettingsModule.Settings.Save()
        Using main As New Frm_NORMENIA
            ' The tests' application domain has no entry assembly: Application.Restart refuses, and
            ' the handler shows that error where the program would restart.
            CloseDialogsDuring(Sub() CallPrivate(main, "ResetSettingsAndRestart"))
        End Using
        Support.SettingsModule.Settings.Reload()
        Try
            Assert.Equal(CStr(Support.SettingsModule.Settings.Properties("IdMAchine").DefaultValue), Support.SettingsModule.Settings.IdMAchine)
        Finally
            Support.SettingsModule.Settings.PathProjet = projects
        End Try
    End Sub
End Class
