Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports NORMENIA
Imports Support
Imports Xunit

''' <summary>
''' The dialogs that the main window opens: baskets, PDF list, positions received by IP, About.
''' </summary>
Public Class DialogsTests

    ''' <summary>
    ''' A left click in the middle of a cell of the grid, as the user clicks it.
    ''' </summary>
    Private Shared Sub ClickCell(grid As C1.Win.C1FlexGrid.C1FlexGrid, row As Integer, col As Integer)
        Dim view As DataGridView = grid.Controls.OfType(Of DataGridView)().First()
        Dim cell As Rectangle = view.GetCellDisplayRectangle(col, row - grid.Rows.Fixed, False)
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2, 0)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(view, New Object() {click})
    End Sub

    ''' <summary>
    ''' A connection to the port of this machine, tried again while nothing listens there yet.
    ''' </summary>
    Private Shared Function ConnectWhenListening(port As Integer) As TcpClient
        Dim until As Date = Date.Now.AddSeconds(5)
        Do
            Try
                Return New TcpClient("127.0.0.1", port)
            Catch ex As SocketException When Date.Now < until
                Application.DoEvents()
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Waits until the background workers of RadioTransferSend and RadioTransferReceive have ended,
    ''' as they do within a second of Stop: while one is still busy, its Start keeps the old one
    ''' (and the receiver its old port).
    ''' </summary>
    Private Shared Sub WaitUntilTheTransfersHaveStopped()
        RadioTransferReceive.Stop()
        For Each worker As ComponentModel.BackgroundWorker In {
                CType(GetType(RadioTransferSend).GetProperty("_backgroundWorker", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), ComponentModel.BackgroundWorker),
                CType(GetType(RadioTransferReceive).GetProperty("_backgroundWorkerUDP", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), ComponentModel.BackgroundWorker)}
            WaitFor(Function() Not worker.IsBusy)
        Next
    End Sub

    ''' <summary>
    ''' The main window shown while positions between machines are received by IP (TCP) on the
    ''' given port of this machine.
    ''' </summary>
    Private Shared Function MainWindowReceivingByIp(port As Integer) As Frm_NORMENIA
        With SettingsModule.Settings
            .PathProjet = NewFolder()
            .UseMachTranfert = True
            .SendByRadio = False
            .SendByIP = True
            .IpTransferTcp = True
            .RadioTransferIp = "127.0.0.1"
            .RadioTransferPort = port
        End With
        WaitUntilTheTransfersHaveStopped()
        Dim main As New Frm_NORMENIA
        main.Show()
        Return main
    End Function

    ''' <summary>Waits while the receive queue is polled, until the count shows or a time has passed.</summary>
    Private Shared Sub PollUntil(main As Frm_NORMENIA, count As String, seconds As Integer)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Date.Now < until AndAlso main.ButTReceiveWifi.Text <> count
            Application.DoEvents()
        End While
    End Sub

    Private Shared Sub StopReceivingByIp(main As Frm_NORMENIA)
        main.Close()
        StopReceivePolling(main)
        SettingsModule.Settings.UseMachTranfert = False
        SettingsModule.Settings.SendByIP = False
        WaitUntilTheTransfersHaveStopped()
    End Sub

    Private Shared Sub Choose(panel As TableLayoutPanel, tag As String)
        panel.Controls.OfType(Of RadioButton)().First(Function(b) CStr(b.Tag) = tag).PerformClick()
    End Sub

    <Fact>
    Public Sub BasketChoicesFillTheGridAndSavingWithoutAVolumeIsRefused()
        SettingsModule.Settings.PathProjet = NewFolder()
        SettingsModule.Settings.UsePanier = True
        SettingsModule.Settings.PanierBasketVolume = 0
        Dim row As Object() = Nothing
        Dim openAfterSave As Boolean
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            OpenProjectBehindLicenceCheck(main, ProjectFromTemplate(SettingsModule.Settings.PathProjet, "Parcelle"), enableControls:=True)
            Dim texts As List(Of String) = AnswerDialogsDuring(
                Sub() main.ButAddVoyage.PerformClick(),
                Sub(form)
                    If TypeOf form Is FrmPourcEss Then
                        Dim baskets As FrmPourcEss = CType(form, FrmPourcEss)
                        ClickCell(baskets.GrdPoucEssence, 1, 1)
                        ClickCell(baskets.GrdPoucEssence, 1, 3)
                        row = Enumerable.Range(1, 4).Select(Function(col) baskets.GrdPoucEssence(1, col)).ToArray()
                        baskets.btnSave.PerformClick()
                        openAfterSave = baskets.Visible
                    ElseIf TypeOf form Is FrmPanier Then
                        Dim choice As FrmPanier = CType(form, FrmPanier)
                        Choose(choice.TableLayoutEssences, "PIN")
                        Choose(choice.TableLayoutProduits, "BO")
                        Choose(choice.TableLayoutPourcent, "50")
                        choice.btnSave.PerformClick()
                    ElseIf TypeOf form Is FrmPanierDestination Then
                        Dim destination As FrmPanierDestination = CType(form, FrmPanierDestination)
                        Choose(destination.TableLayoutDestinations, "VALVOBEX BER 04")
                        destination.btnSave.PerformClick()
                    End If
                End Sub)

            Assert.Equal(New Object() {"PIN", "BO", "VALVOBEX BER 04", "50"}, row)
            Assert.Contains("Vous devez spécifier le volume du panier.", texts)
            Assert.True(openAfterSave, "the dialog stays open")
        Finally
            main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PdfListShowsTheFolderOldestFirst()
        SettingsModule.Settings.PathProjet = NewFolder()
        SettingsModule.Settings.SeeButPDF = True
        Dim folder As String = Path.Combine(SettingsModule.Settings.PathProjet, SettingsModule.Settings.ImportWifi)
        Directory.CreateDirectory(folder)
        Dim age As Integer = 0
        For Each name As String In {"plan", "coupe", "abattage"}
            Dim file As String = Path.Combine(folder, name & ".pdf")
            IO.File.WriteAllText(file, "%PDF-1.4")
            IO.File.SetLastWriteTime(file, Date.Now.AddDays(-3 + age))
            age += 1
        Next
        IO.File.WriteAllText(Path.Combine(folder, "notes.txt"), "")

        Dim listed As String() = Nothing
        Dim shown As String = ""
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            AnswerDialogsDuring(Sub() main.ButPDF.PerformClick(),
                                Sub(form)
                                    Dim view As Frm_view_PDF = CType(form, Frm_view_PDF)
                                    listed = view.CboPDF.Items.Cast(Of Object)().Select(Function(item) CStr(item)).ToArray()
                                    shown = view.Controls.OfType(Of Spire.PdfViewer.Forms.PdfDocumentViewer)().Single().FileName
                                End Sub)
        Finally
            main.Close()
        End Try
        Assert.Equal({"plan", "coupe", "abattage"}, listed)
        Assert.Equal(Path.Combine(folder, "plan.pdf"), shown)
    End Sub

    <Fact>
    Public Sub PositionsReceivedByIpAreCountedAndAMalformedLineIsRejected()
        Dim port As Integer = FreePort()
        Dim main As Frm_NORMENIA = MainWindowReceivingByIp(port)
        Try
            Using client As TcpClient = ConnectWhenListening(port)
                Dim send = Sub(text As String)
                               Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
                               client.GetStream().Write(bytes, 0, bytes.Length)
                           End Sub
                send("VE2|3|4612.5|00615.0" & vbLf)
                PollUntil(main, "1", 5)
                Assert.Equal("1", main.ButTReceiveWifi.Text)
                send("VE2|3|4612.5" & vbLf & "VE3|1|4613.0|00616.0|12" & vbLf)
                PollUntil(main, "2", 5)
                ' One more poll: the malformed line stays out of the count.
                PollUntil(main, "", 1)
            End Using
            Assert.Equal("2", main.ButTReceiveWifi.Text)
        Finally
            StopReceivingByIp(main)
        End Try
    End Sub

    <Fact>
    Public Sub PositionsFromTwoConnectionsAtOnceAreNotMixed()
        Dim port As Integer = FreePort()
        Dim main As Frm_NORMENIA = MainWindowReceivingByIp(port)
        Try
            Dim send = Sub(client As TcpClient, text As String)
                           Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
                           client.GetStream().Write(bytes, 0, bytes.Length)
                       End Sub
            ' A line cut in two by the first machine, with a whole line of a second machine between.
            Using first As TcpClient = ConnectWhenListening(port), second As TcpClient = ConnectWhenListening(port)
                send(first, "VE2|3|4612.5|")
                PollUntil(main, "", 1)
                send(second, "VE3|1|4613.0|00616.0" & vbLf)
                PollUntil(main, "1", 5)
                send(first, "00615.0" & vbLf)
                PollUntil(main, "2", 5)
            End Using
            Assert.Equal("2", main.ButTReceiveWifi.Text)
        Finally
            StopReceivingByIp(main)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductCodeAndRefusesAWrongKey()
        Dim dialogCode As String = "", aboutCode As String = ""
        Dim openAfterWrongKey As Boolean, keypad As Boolean
        Dim main As New Frm_NORMENIA
        Try
            main.Show()
            Dim texts As List(Of String) = AnswerDialogsDuring(
                Sub() main.ButAbout.PerformClick(),
                Sub(form)
                    If TypeOf form Is LicenseDialog Then
                        Dim dialog As LicenseDialog = CType(form, LicenseDialog)
                        dialogCode = dialog.lblNumProduit.Text
                        dialog.txtNumLicense.Text = "ABC-DEF-GHI-JKL"
                        dialog.btnEnregistrer.PerformClick()
                        openAfterWrongKey = dialog.Visible
                        dialog.btnAnnuler.PerformClick()
                    ElseIf TypeOf form Is LicenseForm Then
                        Dim about As LicenseForm = CType(form, LicenseForm)
                        aboutCode = about.TxtProduct.Text
                        keypad = about.ButKeyBoard.Visible
                    End If
                End Sub)

            Assert.Contains("Fausse clé." & vbCrLf & "Veuillez entrer un numéro valide.", texts)
            Assert.True(openAfterWrongKey, "the licence dialog stays open")
            Assert.Matches("^\d{3}-\d{3}-\d{3}-\d{3}$", aboutCode)
            Assert.Equal(aboutCode.Replace("-", ResourceStrings.GetString(11477)), dialogCode)
            Assert.True(keypad, "the keypad is offered for a key")
        Finally
            main.Close()
        End Try
    End Sub
End Class
