' A tray-resident settings and control window for a Windows service that records accelerometer
' readings into SQLite files. At load it reads its settings from the registry, shows the service
' state and then hides itself, so the tray icon or menu brings it back. ShowCurrentStatus is the
' refresh point: Start, Stop, Load and a timer call it, and it in turn reloads the last ten log
' events. A second timer shows the newest row of the most recently written database file in the
' chosen folder. Installing and removing the service run hidden "sc" commands and do not wait for
' them.
Imports System.ServiceProcess
Imports System.IO
Imports System.Data.SQLite
Imports System.Diagnostics.Eventing.Reader
Public Class Form1
    ''' <summary>
    ''' Set only by the quit menu item, so that FormClosing lets that close through instead of
    ''' hiding the window.
    ''' </summary>
    Dim _closing As Boolean

    Public Sub New()
        ' Automatic scaling is turned off and the font is sized from the screen DPI by hand: at 96
        ' DPI the size is 96*14/96 = 14, and at 144 DPI it is 96*14/144 ≈ 9.33, in the font's own
        ' unit.
        Me.AutoScaleMode = AutoScaleMode.None

        Using g = CreateGraphics()
            Font = New Font(Font.Name, 96 * 14 / g.DpiX,
                Font.Style, Font.Unit, Font.GdiCharSet, Font.GdiVerticalFont)
        End Using
        InitializeComponent()
    End Sub


    Private Sub QuitterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitterToolStripMenuItem.Click
        _closing = True
        Me.Close()
    End Sub

    Private Sub ConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigurationToolStripMenuItem.Click
        If Me.Visible = False Then
            Me.Visible = True
            Me.Activate()
        End If
    End Sub

    Private Sub btnSelectFolder_Click(sender As Object, e As EventArgs) Handles btnSelectFolder.Click
        Dim foldSelect As FolderBrowserDialog = New FolderBrowserDialog()

        ' On cancel the previous path is kept; the chosen folder is only written to the registry
        ' by Save.
        If foldSelect.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        ' On appelle cette boite de dialogue fenetrer de dialogue de dossier
        Me.txtDatabase.Text = foldSelect.SelectedPath
    End Sub


    Private Sub UpdateEvents()
        ' Matches only the events raised by the accelerometer service's provider in the
        ' Application log.
        Const query As String = "*[System/Provider/@Name=""VALVOBEX Accéléromètre""]"
        Dim log As New EventLogQuery("Application", PathType.LogName, query)

        ' Récupération des evenements
        Dim files = New List(Of System.Diagnostics.Eventing.Reader.EventRecord)
        Using reader = New EventLogReader(log)
            Dim record = reader.ReadEvent()
            While record IsNot Nothing
                files.Add(record)
                record = reader.ReadEvent()
            End While
        End Using

        ' Stockage de texte pour comparaison
        Dim eventStrings = New List(Of String)
        ' Only the ten newest events are shown, newest first; all records read are disposed
        ' afterwards, not just the shown ten.
        For Each record In files.OrderByDescending(Function(e) e.TimeCreated).Take(10)
            eventStrings.Add(record.LevelDisplayName + ": " + record.TimeCreated.ToString() + ": " + record.FormatDescription())
        Next
        For Each record In files
            record.Dispose()
        Next

        ' Si réellement différent, remplacer contenu
        If ListBox1.Items.OfType(Of String).SequenceEqual(eventStrings) Then
            ' Rien à changer
        Else
            ' Reset
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            For Each line In eventStrings
                ListBox1.Items.Add(line)
            Next
            ListBox1.EndUpdate()

        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Opening SOFTWARE under LocalMachine with write access needs administrator rights;
        ' CreateSubKey opens the key or creates it on first run.
        Using software = My.Computer.Registry.LocalMachine.OpenSubKey(“SOFTWARE”, True), valvobex = software.CreateSubKey(“VALVOBEX”), key = valvobex.CreateSubKey(“ACCELEROMETER”)
            txtDatabase.Text = key.GetValue("databasePath")
            ' With no stored values, the interval defaults to 10000 and the machine name to
            ' "machine1".
            NumericUpDown1.Value = key.GetValue("interval", 10000)
            txtMachineName.Text = key.GetValue("machine", "machine1")
        End Using
        ShowCurrentStatus()
        ' The window starts hidden, leaving only the tray icon.
        Me.Hide()
    End Sub

    Private Sub Start()
        Try
            Using service = New ServiceController("VALVOBEX_Accelerometer")
                ' Start does not wait for the service, so the status shown right after is often a
                ' pending state; the status timer picks up the final one.
                service.Start()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ShowCurrentStatus()
    End Sub

    Private Sub ShowCurrentStatus()
        Try
            Using service = New ServiceController("VALVOBEX_Accelerometer")

                ' For a service that is not installed, reading Status throws, and the catch block
                ' then offers installation instead.
                lblStatut.Text = service.Status.ToString()
                ' In pending states both Start and Stop stay disabled.
                btnStart.Enabled = service.Status = ServiceProcess.ServiceControllerStatus.Stopped
                btnStop.Enabled = service.Status = ServiceProcess.ServiceControllerStatus.Running
                btnUninstall.Enabled = True
                btnInstaller.Enabled = False
            End Using
        Catch ex As Exception
            lblStatut.Text = "Le service n'est pas installé."
            btnStart.Enabled = False
            btnStop.Enabled = False
            btnInstaller.Enabled = True
            btnUninstall.Enabled = False
        End Try

        UpdateEvents()
    End Sub

    Private Sub [Stop]()
        Try
            Using service = New ServiceController("VALVOBEX_Accelerometer")
                service.Stop()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ShowCurrentStatus()
    End Sub


    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing with the window's button only hides it; Quit and system closes such as shutdown
        ' proceed.
        If Not _closing AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        Else
            ' Laisser son cours naturel
        End If
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Start()
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        Me.Stop()
    End Sub

    Private Sub NotifyIcon1_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseClick
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        If Me.Visible = False Then
            Me.Visible = True
            Me.Activate()
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Using software = My.Computer.Registry.LocalMachine.OpenSubKey(“SOFTWARE”, True), valvobex = software.CreateSubKey(“VALVOBEX”), key = valvobex.CreateSubKey(“ACCELEROMETER”)
            ' The same key and value names that Load reads back.
            key.SetValue("interval", NumericUpDown1.Value, Microsoft.Win32.RegistryValueKind.DWord)
            key.SetValue("databasePath", txtDatabase.Text, Microsoft.Win32.RegistryValueKind.String)
            key.SetValue("machine", txtMachineName.Text, Microsoft.Win32.RegistryValueKind.String)
        End Using
        MsgBox("Paramètres enregistrés.")
    End Sub

    Private Sub timerUpdateStatus_Tick(sender As Object, e As EventArgs) Handles timerUpdateStatus.Tick
        ' The status and event list are not refreshed while the window is hidden.
        If Me.Visible = False Then
            Return
        End If
        ShowCurrentStatus()
    End Sub

    Private Sub btnInstaller_Click(sender As Object, e As EventArgs) Handles btnInstaller.Click
        Dim serviceName = "AccelerometerWindowsService.exe"
        Dim servicePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, serviceName)

        If Not File.Exists(servicePath) Then
            MsgBox("Impossible de trouver le fichier " + servicePath)
            Return
        End If

        ' Installation du service
        btnInstaller.Enabled = False
        Dim p = New Process()
        Dim psi = New ProcessStartInfo()
        psi.WindowStyle = ProcessWindowStyle.Hidden
        psi.FileName = "cmd.exe"
        ' "sc" needs the space after each "=". The second command, chained by "&", makes the
        ' service restart 1000 ms after a failure and resets the failure count after 5 seconds.
        psi.Arguments = "/C sc create VALVOBEX_Accelerometer start= auto binpath= """ + servicePath + """ & sc failure VALVOBEX_Accelerometer reset= 5 actions= restart/1000 "
        p.StartInfo = psi
        p.Start()

    End Sub

    Private Sub btnUninstall_Click(sender As Object, e As EventArgs) Handles btnUninstall.Click
        Try
            Using service = New ServiceController("VALVOBEX_Accelerometer")
                ' Any error, such as a service that is missing or already stopped, is ignored so
                ' that deletion is still attempted.
                service.Stop()
            End Using
        Catch ex As Exception
        End Try

        btnInstaller.Enabled = False
        Dim p = New Process()
        Dim psi = New ProcessStartInfo()
        psi.WindowStyle = ProcessWindowStyle.Hidden
        psi.FileName = "cmd.exe"
        psi.Arguments = "/C sc delete """ + "VALVOBEX_Accelerometer" + """"
        p.StartInfo = psi
        p.Start()
    End Sub

    Private Sub timerUpdateReading_Tick(sender As Object, e As EventArgs) Handles timerUpdateReading.Tick
        ' Cleared first, so the label stays empty when the window is hidden, the table is empty or
        ' the read fails.
        lblReading.Text = ""

        If Not Me.Visible Then
            Return
        End If

        Try
            Dim dt = GetDataTable()
            If dt.Rows.Count = 0 Then
                Return
            End If

            ' Get last value read
            Dim list As List(Of String) = New List(Of String)
            For Each col As DataColumn In dt.Columns
                ' The last row in query order (the SELECT has no ORDER BY) gives each column as
                ' "name:value", for example "x:0.1, y:0.2"; nulls show as empty.
                Dim line = dt.Rows.OfType(Of DataRow).Last().Item(col)
                If IsDBNull(line) Then
                    line = ""
                End If
                list.Add(col.ColumnName + ":" + line.ToString())
            Next

            lblReading.Text = String.Join(", ", list)

        Catch ex As Exception
            ' Rien en cas d'erreur
        End Try
    End Sub

    Private Function GetDataTable() As DataTable
        ' Any failure here is an exception; the reading timer ignores it and the data button shows
        ' its message.
        If txtDatabase.Text = "" OrElse Not Directory.Exists(txtDatabase.Text) Then
            ' Impossible de trouver le fichier
            Throw New ApplicationException("Impossible de trouver la base de données.")
        End If

        Dim folder = txtDatabase.Text
        ' Every file in the folder is a candidate, whatever its extension; the one written last is
        ' opened as the SQLite database.
        Dim mostRecentFile As IOrderedEnumerable(Of String) = From fullpath As String In Directory.GetFiles(folder) Order By File.GetLastWriteTime(fullpath) Descending
        If Not mostRecentFile.Any() Then
            Throw New ApplicationException("Impossible de trouver la base de données.")
        End If

        Dim table As DataTable = New DataTable()

        ' Ouverture d'une connexion à SQlite avec un table
        Dim connectionString = New SQLiteConnectionStringBuilder()
        connectionString.DataSource = mostRecentFile.First()

        Using cxn = New SQLiteConnection(connectionString.ToString())
            cxn.Open()

            ' The whole accelerometer table is loaded on each call, including each reading timer
            ' tick.
            Using cmd = New SQLiteCommand("SELECT * FROM accelerometer;", cxn)
                Using da = New SQLiteDataAdapter(cmd)
                    da.Fill(table)
                End Using
            End Using

        End Using

        Return table
    End Function

    Private Sub btnShowData_Click(sender As Object, e As EventArgs) Handles btnShowData.Click
        Try
            Dim frm = New Form()
            Dim dtg = New DataGridView()

            dtg.DataSource = GetDataTable()
            dtg.ReadOnly = True
            dtg.Dock = DockStyle.Fill

            frm.Controls.Add(dtg)

            frm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            frm.Width = Screen.PrimaryScreen.WorkingArea.Width - 100
            frm.Height = Screen.PrimaryScreen.WorkingArea.Height - 100
            ' The position is a quarter of the work area's far edge: with a work area at 0 and
            ' 1040 high, Top is 260.
            frm.Top = (Screen.PrimaryScreen.WorkingArea.Top + Screen.PrimaryScreen.WorkingArea.Height) / 4
            frm.Left = (Screen.PrimaryScreen.WorkingArea.Left + Screen.PrimaryScreen.WorkingArea.Width) / 4
            frm.Show()
            ' Set once shown: Mono's grid throws when it sizes columns to their cells while it binds.
            dtg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
