Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Reflection
Imports Xunit
Imports NORMENIA
Imports Support

''' <summary>
''' The settings window (main window, actions menu, settings). It reads and writes the program's
''' user settings (My.Settings), so each test first puts the settings it relies on to known values.
''' </summary>
Public Class FrmConfigGPSTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' A main window started later runs the automatic FTP transfer (a ping each turn) while
    ''' UseFTPTansfer is on: each test leaves it off.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SettingsModule.Settings.UseFTPTansfer = False
    End Sub

    ''' <summary>
    ''' Settings that the window reads while it opens, set to plain values. The password is off, so
    ''' the password step lets the window open without asking.
    ''' </summary>
    Private Shared Sub ArrangeSettings()
        With SettingsModule.Settings
            .UseSettingPassWord = False
            .UseVirtualKB = False
            .UseMachTranfert = False
            .UseFrench = True
            .FreqSendFTP = "12"
            .baudrate = "4800"
            .JourneArchivage = 0
            .NbLineToDel = 5000
            .DelLineAuto = False
            .UseFTPTansfer = False
            .ftpHost = ""
            .ftpPort = 21
            .UseBluetoothSensor = False
            .UseListMachine = False
            .UsePanier = False
            .gpsTrailMaxLength = 500
            .gpsTrailPointsDistance = 5
            .trailWidth = 3
            .ScaleBarSize = 14
            .CaractereAff = 12
        End With
    End Sub

    ''' <summary>
    ''' Opens the window as the main window's settings handler does (password step, new window,
    ''' map layers added, ShowDialog), runs the action once it is shown and closes it.
    ''' </summary>
    Private Shared Function OpenAsTheMainWindowDoes(whenShown As Action(Of FrmConfigGPS)) As FrmConfigGPS
        Assert.True(SystemHelper.RequirePasswordDialog())
        Dim frm As New FrmConfigGPS
        frm.ListCouche.Items.Add("Gps Trail")
        Dim failure As Exception = Nothing
        AddHandler frm.Shown, Sub()
                                  Try
                                      whenShown(frm)
                                  Catch ex As Exception
                                      failure = ex
                                  End Try
                              End Sub
        CloseDialogsDuring(Sub() frm.ShowDialog())
        If failure IsNot Nothing Then Throw New Exception("While the window was shown", failure)
        Return frm
    End Function

    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, Flags).Invoke(control, New Object() {e})
    End Sub

    Private Shared Function CallPrivate(frm As FrmConfigGPS, method As String, ParamArray args As Object()) As Object
        Return GetType(FrmConfigGPS).GetMethod(method, Flags).Invoke(frm, args)
    End Function

    <Fact>
    Public Sub OpensFromTheMainWindowAndLoadsTheSettingsIntoItsControls()
        ArrangeSettings()
        With SettingsModule.Settings
            .baudrate = "9600"
            .FreqSendFTP = "6"
            .JourneArchivage = 2
            .NbLineToDel = 4000
            .DelLineAuto = True
            .ftpHost = "ftp.exemple.fr"
            .UseFTPTansfer = True
            .NoAbbateuse = "12"
        End With

        Dim pages As Integer = -1
        Dim baud As String = "", hours As String = "", day As String = "", nbLine As String = ""
        Dim host As String = "", idAbat As String = "", layer As String = ""
        Dim nbLineEnabled, ftpEnabled As Boolean
        Using frm As FrmConfigGPS = OpenAsTheMainWindowDoes(
            Sub(f)
                pages = f.TabControl1.TabPages.Count
                baud = f.cboBaudRates.Text
                hours = f.CboFTP_Hrs.Text
                day = f.CboJourArchive.Text
                nbLine = f.TxtNbLine.Text
                nbLineEnabled = f.TxtNbLine.Enabled
                host = f.txtFtpHost.Text
                ftpEnabled = f.GrpFTP.Enabled
                idAbat = f.TxtIdAbat.Text
                layer = CStr(f.ListCouche.Items(0))
            End Sub)
        End Using

        ' TabPage7 (transfer over IP) is taken off on load.
        Assert.Equal(6, pages)
        Assert.Equal("9600", baud)
        Assert.Equal("6", hours)
        Assert.Equal("Mercredi", day)
        Assert.Equal("4000", nbLine)
        Assert.True(nbLineEnabled)
        Assert.Equal("ftp.exemple.fr", host)
        Assert.True(ftpEnabled)
        Assert.Equal("12", idAbat)
        Assert.Equal("Gps Trail", layer)
    End Sub

    <Fact>
    Public Sub SavingWritesTheChangedValuesBackToTheSettings()
        ArrangeSettings()
        OpenAsTheMainWindowDoes(
            Sub(f)
                f.cboBaudRates.SelectedItem = "19200"
                f.CboJourArchive.SelectedIndex = 4
                f.TxtIdAbat.Text = "V77"
                f.ChkDeleteLine.Checked = True
                f.TxtNbLine.Text = "3000"
                f.ChkUseFTP.Checked = True
                f.txtFtpHost.Text = "ftp.exemple.fr"
                f.txtFtpPort.Text = "2121"
                f.CboFTP_Hrs.Text = "8"
                f.chkUseMachineList.Checked = True
                f.btnEnregistrer.PerformClick()
            End Sub).Dispose()

        With SettingsModule.Settings
            Assert.Equal("19200", .baudrate)
            Assert.Equal(4, .JourneArchivage)
            Assert.Equal("77", .NoAbbateuse)
            Assert.True(.DelLineAuto)
            Assert.Equal(3000, .NbLineToDel)
            Assert.True(.UseFTPTansfer)
            Assert.Equal("ftp.exemple.fr", .ftpHost)
            Assert.Equal(2121, .ftpPort)
            Assert.Equal("8", .FreqSendFTP)
            Assert.True(.UseListMachine)
        End With
    End Sub

    <Fact>
    Public Sub RadioPortThatIsNotANumberKeepsTheSavedPort()
        ArrangeSettings()
        SettingsModule.Settings.RadioTransferPort = 5050
        OpenAsTheMainWindowDoes(
            Sub(f)
                f.txtRadioIpTransferPort.Text = "50a"
                f.btnEnregistrer.PerformClick()
            End Sub).Dispose()

        Assert.Equal(5050, SettingsModule.Settings.RadioTransferPort)
    End Sub

    <Fact>
    Public Sub NbLineAcceptsDigitsOnly()
        Using frm As New FrmConfigGPS
            Dim digit As New KeyPressEventArgs("7"c)
            Raise(frm.TxtNbLine, "OnKeyPress", digit)
            Assert.False(digit.Handled)

            Dim letter As New KeyPressEventArgs("a"c)
            Raise(frm.TxtNbLine, "OnKeyPress", letter)
            Assert.True(letter.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub NbLinePutsBackTheSavedNumberWhenItIsNotOne()
        ArrangeSettings()
        Using frm As New FrmConfigGPS
            frm.TxtNbLine.Text = "2500"
            Raise(frm.TxtNbLine, "OnValidating", New CancelEventArgs())
            Assert.Equal("2500", frm.TxtNbLine.Text)

            For Each wrong As String In {"", "0", "12a"}
                frm.TxtNbLine.Text = wrong
                Raise(frm.TxtNbLine, "OnValidating", New CancelEventArgs())
                Assert.Equal("5000", frm.TxtNbLine.Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UseFtpEnablesTheFtpGroup()
        Using frm As New FrmConfigGPS
            Assert.False(frm.GrpFTP.Enabled)
            frm.ChkUseFTP.Checked = True
            Assert.True(frm.GrpFTP.Enabled)
            Assert.True(frm.txtFtpHost.Enabled)
            frm.ChkUseFTP.Checked = False
            Assert.False(frm.GrpFTP.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EachCheckBoxEnablesTheControlsItGoverns()
        Using frm As New FrmConfigGPS
            Dim governed As New List(Of Tuple(Of CheckBox, Control())) From {
                Tuple.Create(frm.ChkDeleteLine, New Control() {frm.TxtNbLine}),
                Tuple.Create(frm.ChkUsePanier, New Control() {frm.ButSettingVolume}),
                Tuple.Create(frm.chkUseMachineList, New Control() {frm.btnMachineList}),
                Tuple.Create(frm.chkUseBluetoothSensor, New Control() {frm.cboPortsBluetoothSensor, frm.ButPortSca, frm.But_Find_BT})}
            For Each pair In governed
                For Each c As Control In pair.Item2
                    Assert.False(c.Enabled, c.Name)
                Next
                pair.Item1.Checked = True
                For Each c As Control In pair.Item2
                    Assert.True(c.Enabled, c.Name)
                Next
                pair.Item1.Checked = False
                For Each c As Control In pair.Item2
                    Assert.False(c.Enabled, c.Name)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FtpHostLosesItsSpaces()
        Using frm As New FrmConfigGPS
            frm.txtFtpHost.Text = " ftp.exemple .fr "
            Assert.Equal("ftp.exemple.fr", frm.txtFtpHost.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetIpAddressesFillsTheAddressFromThisMachine()
        Dim own As New List(Of String)
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If card.OperationalStatus = OperationalStatus.Up AndAlso card.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each address As UnicastIPAddressInformation In card.GetIPProperties().UnicastAddresses
                    If address.Address.AddressFamily = AddressFamily.InterNetwork Then own.Add(address.Address.ToString())
                Next
            End If
        Next

        Using frm As New FrmConfigGPS
            frm.txtRadioIpTransferAddress.Text = ""
            Dim closed As List(Of String) = CloseDialogsDuring(Sub() Raise(frm.btnGetIpAdresses, "OnClick", EventArgs.Empty))
            If own.Count > 0 Then
                Assert.Equal(own(0), frm.txtRadioIpTransferAddress.Text)
            Else
                ' No network: a message says so and the box stays empty.
                Assert.Equal("", frm.txtRadioIpTransferAddress.Text)
            End If
        End Using
    End Sub

    <Fact>
    Public Sub WifiAddressShowsTheWifiCardsOfThisMachineOrThatThereIsNone()
        Dim wifiCards As List(Of String) = NetworkInterface.GetAllNetworkInterfaces().Where(Function(card) card.NetworkInterfaceType = NetworkInterfaceType.Wireless80211).Select(Function(card) card.Name).ToList()
        ArrangeSettings()
        Using frm As New FrmConfigGPS
            Dim message As String = Assert.Single(AnswerDialogsDuring(Sub() Raise(frm.ButadresWifi, "OnClick", EventArgs.Empty)))
            If wifiCards.Count = 0 Then
                Assert.Equal("Aucune carte Wi-Fi sur cette tablette.", message)
            Else
                Assert.All(wifiCards, Sub(card) Assert.Contains(card, message))
            End If
        End Using
    End Sub

    <Fact>
    Public Sub TransporterIdTakesUnderscoresForSpacesAndCanBeEmptied()
        Using frm As New FrmConfigGPS
            frm.TxtIdTransp.Text = "VE 2"
            Assert.Equal("VE_2", frm.TxtIdTransp.Text)
            frm.TxtIdTransp.Text = ""
            Assert.Equal("", frm.TxtIdTransp.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FtpAccessLineFillsTheFtpBoxes()
        ArrangeSettings()
        Using frm As New FrmConfigGPS
            Assert.False(CBool(CallPrivate(frm, "ApplyFtpAccessLine", "ftp.exemple.fr|2121")))
            Assert.Equal("", frm.txtFtpHost.Text)

            Assert.True(CBool(CallPrivate(frm, "ApplyFtpAccessLine", "ftp.exemple.fr|2121|machine|secret|/depot|Client A")))
            Assert.Equal("ftp.exemple.fr", frm.txtFtpHost.Text)
            Assert.Equal("2121", frm.txtFtpPort.Text)
            Assert.Equal("machine", frm.txtFtpUser.Text)
            Assert.Equal("secret", frm.txtFtpPassword.Text)
            Assert.Equal("/depot", frm.txtFtpLocation.Text)
            Assert.Equal("Client A", SettingsModule.Settings.FTPInfo_Client)
            Assert.EndsWith("Client A", frm.GrpFTP.Text)
        End Using
    End Sub

End Class
