' Windows form that shows statistics from the project SQLite database in GrdStat, imports new CSV
' exports into that database and writes an Excel workbook from a template. ButRefresh_Click drives
' the main path. In Renvalia mode, FindAndDatabaseRenvalia scans RenvaliaWorkDir, converts changed
' files to temp copies, merges and parses them with LoadCsvTable, and pushes the rows into
' TotDerPos before the grid loads. Day changes are then highlighted and the site list is rebuilt.
' My.Settings carries paths, language, mode flags and the saved start date between runs, while PB1
' and DoEvents keep long loops responsive.
Imports System.IO
Imports System.Text.RegularExpressions
Imports CodeProject
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports VALVOBEX

Namespace NORMENIA
Public Class FrmStatHData
    ''' <summary>
    ''' Ends the range now and starts it at the date stored by the last successful refresh or reset.
    ''' It then registers the "Jour" style, which the day-highlight loops fetch by name, so the
    ''' style must exist before any refresh runs.
    ''' </summary>
    Private Sub FrmStatHData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim today_ As DateTime = Now
        DateStop.Value = today_
        DateStart.Value = My.Settings.DateStatH
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        cs = Me.GrdStat.Styles.Add("Jour")
        cs.BackColor = Color.DarkGoldenrod

        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        ' The site list is rebuilt only when both the Entity table and its Chantier column exist;
        ' otherwise the combo keeps whatever it already holds.
        If SQLiteEditor.TableExists(PathDB, "Entity", "ExtData", Support.SystemHelper.ConfigFileName) = True Then
            If SQLiteEditor.ColumnExistsInTable(PathDB, "Entity", "Chantier", "ExtData", Support.SystemHelper.ConfigFileName) = True Then
                Dim sql As String = "SELECT DISTINCT Chantier FROM Entity ORDER BY Chantier ASC"
                Dim TableData As DataTable = SQLiteEditor.ExecuteQuery(PathDB, sql, "ExtData", Support.SystemHelper.ConfigFileName, True)
                Dim SelText As String = ""
                ' The current text is captured before rebinding and set back afterwards, so a site
                ' chosen earlier stays selected when it is still in the new DISTINCT list.
                If CboChantier.Items.Count > 0 Then SelText = CboChantier.Text
                CboChantier.DataSource = TableData
                CboChantier.DisplayMember = "Chantier"
                If SelText <> "" Then CboChantier.Text = SelText
            End If
        End If
    End Sub
    Private Sub ButQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButQuit.Click
        Me.Close()
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Opens its own SQLite connection from c_EcritBase_oleDB plus the path and runs the MAX query
    ''' as a non-query. It then reads LogMax and returns the DateMax field of its first row as text,
    ''' or an empty string when LogMax has no rows.
    ''' </summary>
    Private Function GetEventLogMax(Pont_db As String) As String
        Dim sql As String = String.Format("Select MAX (DateTime) as DateMax from ExtData ")
        Dim connectionString As String = c_EcritBase_oleDB & Pont_db
        Dim ChampDate As String
        Using cnx_U1 As New System.Data.SQLite.SQLiteConnection()
            cnx_U1.ConnectionString = connectionString
            Try
                ' An open failure is swallowed here, so the command below is the one that raises
                ' when the connection is still closed.
                If cnx_U1.State = ConnectionState.Closed Then
                    cnx_U1.Open()
                End If
            Catch ex As Exception
            End Try
            Using cmd1 As New System.Data.SQLite.SQLiteCommand(sql, cnx_U1)
                Dim result1 As Integer = cmd1.ExecuteNonQuery()
            End Using
            Dim sql_tmp As String = "SELECT * FROM LogMax"
            Try
                If cnx_U1.State = ConnectionState.Closed Then
                    cnx_U1.Open()
                End If
            Catch ex As Exception

            End Try
            Dim dt_gps As New DataTable
            Using da1 As New System.Data.SQLite.SQLiteDataAdapter(sql_tmp, cnx_U1)
                Dim id1 As Integer = da1.Fill(dt_gps)
                If dt_gps.Rows.Count > 0 Then
                    ChampDate = dt_gps.Rows(0).Item("DateMax").ToString
                Else
                    ChampDate = ""
                End If

            End Using
        End Using
        Return ChampDate
    End Function
    Private Sub ButReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButReset.Click
        ' Resets the start of the range to now and saves it at once, so the form opens on today's
        ' start until a refresh stores another one.
        Dim today_ As DateTime = Now
        DateStart.Value = today_
        My.Settings.DateStatH = today_
        My.Settings.Save()
    End Sub

    Private Sub ButdelData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButdelData.Click
        ' Deletes the whole project database file, not just rows, after a Yes/No prompt. When the
        ' file does not exist, nothing happens and no message appears.
        Dim Path_Db As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        Dim msginfo As String = ChrW(13) & " Continuer ? "
        If My.Settings.UseFrench = False Then msginfo = ChrW(13) & " Proceed ? "
        Dim result As Integer = MsgBox(msginfo, MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
        If result = MsgBoxResult.No Then Exit Sub
        If IO.File.Exists(Path_Db) = True Then
            Try
                ' Delete the file
                IO.File.Delete(Path_Db)
                ' The grid is shrunk to two rows and two columns with a blank caption and cell, so
                ' no figures from the deleted file stay on screen.
                GrdStat.Rows.Count = 2
                GrdStat.Cols.Count = 2
                GrdStat.Cols.Item(1).Caption = ""
                GrdStat.Item(1, 1) = ""
                If My.Settings.UseFrench = True Then
                    MsgBox(ChrW(13) & "Opération terminée !", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                Else
                    result = MsgBox(ChrW(13) & "Operation performed successfully !", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                End If

            Catch ex As Exception
                ' A failed delete, for example on a file still held open, is reported, and the
                ' grid keeps its content because the resize lines are not reached.
                result = MsgBox(ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            End Try
        End If

    End Sub


    Private Sub ButRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButRefresh.Click

        ' PB1 is shown for the whole refresh; the Finally block hides and zeroes it on success and
        ' on error alike.
        PB1.Visible = True
        PB1.Value = 0

        ' Any error in the import or grid load is shown in a message. The grid keeps whatever state it
        ' reached, only the progress bar is reset, and DateStatH is not saved.
        Try
            'Chantier
            My.Settings.Usechantier = ChkChantier.Checked
            My.Settings.Save()
            ' Chantier stays empty when the site filter is off. A checked box with an empty site
            ' list is unchecked and saved, which also fires ChkChantier_CheckedChanged and
            ' re-enables the date pickers.
            Dim Chantier As String = ""
            If ChkChantier.Checked = True Then
                If CboChantier.Items.Count < 1 Then
                    ChkChantier.Checked = False
                    My.Settings.Usechantier = ChkChantier.Checked
                    My.Settings.Save()
                Else
                    Chantier = CboChantier.Text

                End If
            End If


            LabFind.Visible = False
            ' In Renvalia mode new CSV files are imported into the database before the grid is
            ' loaded. LabFind shows each file name through GetFile during the scan and is reset
            ' afterwards.
            If My.Settings.UseRenvalia Then
                LabFind.Visible = True
                FindAndDatabaseRenvalia()
                Dim ret As Boolean = Support.ApplicationUpdater.LoadGridFromQuery(GrdStat, DateStart.Text, DateStop.Text, Chantier, ChkRapDetail.Checked, LabProd, PB1)
                LabFind.Text = "DoEvents"
            Else
                ' Outside Renvalia mode the grid is loaded straight from the existing database,
                ' without any file import.
                Support.ApplicationUpdater.LoadGridData(GrdStat, DateStart.Text, DateStop.Text, Chantier, ChkRapDetail.Checked, LabProd, PB1)
            End If
            ' The day highlight runs only for the summary view, with UseLogMax set and a ROULEUR
            ' column present. A row gets the "Jour" style when its DAY differs from the previous
            ' row's: DAY values A, A, B, B, A style rows 1, 3 and 5.
            If Not ChkRapDetail.Checked Then
                If (My.Settings.UseLogMax) Then
                    Dim jourprec As String = ""
                    If GrdStat.Cols.IndexOf("ROULEUR") > -1 Then
                        ' Row 0 is not visited, so the grid's header row keeps its own style.
                        For i As Integer = 1 To GrdStat.Rows.Count - 1
                            If i = 1 Then
                                jourprec = GrdStat.Item(i, "DAY")
                                GrdStat.Rows(i).Style = GrdStat.Styles("Jour")
                            Else
                                If GrdStat.Item(i, "DAY") <> jourprec Then
                                    jourprec = GrdStat.Item(i, "DAY")
                                    GrdStat.Rows(i).Style = GrdStat.Styles("Jour")
                                End If
                            End If
                        Next
                    End If
                End If
            End If


            ' The site list is rebuilt after the load so sites now present in Entity appear; the
            ' typed selection is kept as in Load.
            Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
            If SQLiteEditor.TableExists(PathDB, "Entity", "ExtData", Support.SystemHelper.ConfigFileName) = True Then
                If SQLiteEditor.ColumnExistsInTable(PathDB, "Entity", "Chantier", "ExtData", Support.SystemHelper.ConfigFileName) = True Then
                    Dim Sql As String = "SELECT DISTINCT Chantier FROM Entity ORDER BY Chantier ASC"
                    Dim TableData As DataTable = SQLiteEditor.ExecuteQuery(PathDB, Sql, "ExtData", Support.SystemHelper.ConfigFileName, True)
                    Dim SelText As String = ""
                    If CboChantier.Items.Count > 0 Then SelText = CboChantier.Text
                    CboChantier.DataSource = TableData
                    CboChantier.DisplayMember = "Chantier"
                    If SelText <> "" Then CboChantier.Text = SelText
                End If
            End If

            ' Fin de la mise à jour
            My.Settings.DateStatH = DateStart.Value
            My.Settings.Save()
            ' ButSelect becomes usable after a successful refresh; ButSelect_Click disables it
            ' again only when the database file is missing.
            ButSelect.Enabled = True
            GrdStat.AutoSizeCols(10)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        Finally
            PB1.Visible = False
            PB1.Value = 0
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies column sizing and the day highlight to the rows already in GrdStat without
    ''' querying the database. The file check only decides whether the button stays enabled.
    ''' </summary>
    Private Sub ButSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSelect.Click
        Dim Path_Db As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        If Not IO.File.Exists(Path_Db) Then
            ButSelect.Enabled = False
        Else
            GrdStat.AutoSizeCols(10)
            If Not ChkRapDetail.Checked Then
                If (My.Settings.UseLogMax) Then
                    Dim jourprec As String = ""
                    If GrdStat.Cols.IndexOf("ROULEUR") > -1 Then
                        For i As Integer = 1 To GrdStat.Rows.Count - 1
                            If i = 1 Then
                                jourprec = GrdStat.Item(i, "DAY")
                                GrdStat.Rows(i).Style = GrdStat.Styles("Jour")
                            Else
                                If GrdStat.Item(i, "DAY") <> jourprec Then
                                    jourprec = GrdStat.Item(i, "DAY")
                                    GrdStat.Rows(i).Style = GrdStat.Styles("Jour")
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same import flow as FindAndDatabaseRenvalia, but it reads the last date over its own
    ''' connection and skips the CodeUtil import and the StatCodeUtil step.
    ''' </summary>
    Private Function TotDerPos() As Boolean
        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        Dim LastDayFind As DateTime
        Dim dateStr As String = ""

        If System.IO.File.Exists(PathDB) Then
            dateStr = GetTotDPDateMax(PathDB)
            LastDayFind = DateTime.Parse(dateStr)
            ' The cutoff lies nDery + 30 days before the last stored date, which is 2 × nDery + 30
            ' days before now. A last date 10 days old gives a cutoff 50 days back.
            Dim nDery As Integer = DateAndTime.Now.Subtract(LastDayFind).Days
            LastDayFind = LastDayFind.AddDays(-(nDery + 30))
        Else
            ' Without a database file the cutoff is 7000 days back and dateStr stays empty, so
            ' LoadCsvTable applies no date filter and keeps every row.
            LastDayFind = DateAndTime.Now.AddDays(-7000)
        End If

        If Not System.IO.Directory.Exists(My.Settings.RenvaliaWorkDir) Then

            Dim msgInfo2 As String = ChrW(13) & "Répertoire inaccessible"
            If My.Settings.UseFrench = False Then msgInfo2 = "Dir Not found"
            Dim result As Integer = MsgBox(msgInfo2, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Return False
        End If
        Dim listFileFind As ArrayList = New ArrayList()
        ' Scans RenvaliaWorkDir and all subfolders for names ending in _tpda.csv. UpdateProgress
        ' pumps messages during the scan and GetFile shows each name in LabFind.
        Dim mydlgfiles As IEnumerable(Of FileData) = _
            FastDirectoryEnumerator.GetFiles(My.Settings.RenvaliaWorkDir + "\",
                                             "*_tpda.csv",
                                             System.IO.SearchOption.AllDirectories,
                                             AddressOf UpdateProgress,
                                             AddressOf GetFile)
        PB1.Value = 0
        ' The extra 5 keeps Maximum above zero even with no matching file; the guarded increment
        ' below never passes Maximum.
        PB1.Maximum = mydlgfiles.Count + 5
        PB1.Visible = True
        For Each fichier In mydlgfiles
            ' Files last written after the cutoff are converted to temp copies; listFileFind holds
            ' the copies' paths, which the later loop deletes.
            If (fichier.LastWriteTime > LastDayFind) Then
                Dim ret As Integer = listFileFind.Add(GetlocalFileCSV(fichier.Path))
            End If
            If (PB1.Value < PB1.Maximum) Then
                PB1.Value += 1
                System.Windows.Forms.Application.DoEvents()
            End If
        Next

        If listFileFind.Count = 0 Then
            Dim msgInfo3 As String = ChrW(13) & "Aucun fichier retenu"
            If My.Settings.UseFrench = False Then msgInfo3 = "No File selected"
            Dim result As Integer = MsgBox(msgInfo3, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Return False

        Else
            ' GetTempFileName creates an empty file, which is removed so the first AppendAllText
            ' creates the merged file fresh. The copies are appended in scan order, each with its
            ' own header line.
            Dim resultFinal As String = System.IO.Path.GetTempFileName()
            If File.Exists(resultFinal) Then File.Delete(resultFinal)
            For i As Integer = 0 To listFileFind.Count - 1

                IO.File.AppendAllText(resultFinal, IO.File.ReadAllText(listFileFind.Item(i)), System.Text.Encoding.Default)
            Next
            For i As Integer = 0 To listFileFind.Count - 1
                Try
                    If (IO.File.Exists(listFileFind.Item(i).ToString)) Then
                        IO.File.Delete(listFileFind.Item(i).ToString)
                    End If
                Catch ex As Exception

                End Try
            Next
            ' LoadCsvTable keeps only rows newer than dateStr, drops non-numeric lines such as the
            ' repeated headers, and returns the rows sorted by DateTime.
            Dim MyTable As System.Data.DataTable = LoadCsvTable(resultFinal, True, PB1, dateStr)

            PB1.Refresh()

            PB1.Value = 0
            PB1.Maximum = 100
            PB1.Visible = True
            Dim op As SQLiteEditor.OperationResult
            ' Empty strings are passed where FindAndDatabaseRenvalia passes "ExtData" and the
            ' configuration file name.
            op = SQLiteEditor.UpdateDatabaseTableWithDataTable(PathDB, MyTable, "TotDerPos", False, "", "")
            Try

                While Not op.IsFinished    ' Wait until the update is completed but do not block the form
                    Application.DoEvents()
                    PB1.Value = op.CurrentProgress
                End While
            Catch ee As Exception

                MsgBox(ee.Message)
            End Try

            Dim res As Boolean = Support.ApplicationUpdater.ApplySchemaChanges(PathDB)
            If My.Settings.UseFrench = True Then
                Dim result As Integer = MsgBox(ChrW(13) & "Opération terminée !", MsgBoxStyle.OkOnly)
            Else
                Dim result As Integer = MsgBox(ChrW(13) & "Operation performed successfully !", MsgBoxStyle.OkOnly)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Imports new Renvalia CSV exports into TotDerPos. It returns False when RenvaliaWorkDir is
    ''' missing, when no file qualifies, or when polling the update throws. It returns True after
    ''' the update and the three schema steps complete.
    ''' </summary>
    Private Function FindAndDatabaseRenvalia() As Boolean
        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        Dim LastDayFind As DateTime
        Dim dateStr As String = ""

        If System.IO.File.Exists(PathDB) Then
            ' This reader goes through SQLiteEditor and also falls back to 100 days ago when
            ' TotDerPos exists but holds no dated rows.
            dateStr = GetTotDPDateMaxEditor(PathDB)
            LastDayFind = DateTime.Parse(dateStr)

            ' Same cutoff rule as TotDerPos: a last stored date 2 days old puts the cutoff 34 days
            ' before now. Files touched in that window are re-read, and LoadCsvTable filters out
            ' rows not newer than the stored maximum.
            Dim nDery As Integer = DateAndTime.Now.Subtract(LastDayFind).Days
            LastDayFind = LastDayFind.AddDays(-(nDery + 30))
        Else
            LastDayFind = DateAndTime.Now.AddDays(-7000)
        End If
        If Not System.IO.Directory.Exists(My.Settings.RenvaliaWorkDir) Then

            Dim msgInfo2 As String = ChrW(13) & "Répertoire inaccessible"
            If My.Settings.UseFrench = False Then msgInfo2 = "Dir Not found"
            Dim result As Integer = MsgBox(msgInfo2, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Return False
        End If
        Dim listFileFind As ArrayList = New ArrayList()
        Dim mydlgfiles As IEnumerable(Of FileData) = _
            FastDirectoryEnumerator.GetFiles(My.Settings.RenvaliaWorkDir + "\",
                                             "*_tpda.csv",
                                             System.IO.SearchOption.AllDirectories,
                                             AddressOf UpdateProgress,
                                             AddressOf GetFile)
        PB1.Value = 0
        PB1.Maximum = mydlgfiles.Count + 5
        PB1.Visible = True
        Dim UpdExdDpos As String = ""
        For Each fichier In mydlgfiles
            If (fichier.LastWriteTime > LastDayFind) Then
                listFileFind.Add(GetlocalFileCSV(fichier.Path))
                ' A GSF_NAV_Current_CodeUtil.json beside any selected file is remembered. When
                ' several folders have one, the last seen in scan order is the one imported.
                Dim Path_Ser As String = Path.GetDirectoryName(fichier.Path)
                Path_Ser = Path.Combine(Path_Ser, "GSF_NAV_Current_CodeUtil.json")
                If IO.File.Exists(Path_Ser) Then
                    UpdExdDpos = Path_Ser
                End If
            End If
            If (PB1.Value < PB1.Maximum) Then
                PB1.Value += 1
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        ' The code list is imported before the CSV count check, so it is refreshed even when no
        ' CSV qualifies.
        If System.IO.File.Exists(UpdExdDpos) Then
            Dim ret3 As Boolean = ImportRegexRecords(UpdExdDpos)
        End If


        If listFileFind.Count = 0 Then
            Dim msgInfo3 As String = ChrW(13) & "Aucun fichier retenu"
            If My.Settings.UseFrench = False Then msgInfo3 = "No File selected"
            MsgBox(msgInfo3, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Return False

        Else
            ' The converted copies are concatenated into one temp file in scan order using the
            ' system default encoding, so LoadCsvTable parses a single file; each copy's header
            ' line comes along.
            Dim resultFinal As String = System.IO.Path.GetTempFileName()
            If File.Exists(resultFinal) Then File.Delete(resultFinal)
            For i As Integer = 0 To listFileFind.Count - 1

                IO.File.AppendAllText(resultFinal, IO.File.ReadAllText(listFileFind.Item(i)), System.Text.Encoding.Default)
            Next
            ' listFileFind holds only the temp copies made by GetlocalFileCSV, so this deletes
            ' those copies, never the files in RenvaliaWorkDir. A failed delete is ignored.
            For i As Integer = 0 To listFileFind.Count - 1
                Try
                    If (IO.File.Exists(listFileFind.Item(i).ToString)) Then
                        IO.File.Delete(listFileFind.Item(i).ToString)
                    End If
                Catch ex As Exception

                End Try
            Next
            ' Rows are kept only when newer than dateStr, the newest DateTime already in
            ' TotDerPos, so rows from re-read files that are already stored are left out.
            Dim MyTable As System.Data.DataTable = LoadCsvTable(resultFinal, True, PB1, dateStr)
            Try
                ' The merged temp file is removed once parsed; a failed delete is ignored.
                If File.Exists(resultFinal) Then File.Delete(resultFinal)
            Catch ex As Exception
            End Try

            PB1.Refresh()

            ' PB1 is rescaled here because the polling loop below copies op.CurrentProgress into
            ' it directly.
            PB1.Value = 0
            PB1.Maximum = 100
            PB1.Visible = True
            Dim op As SQLiteEditor.OperationResult
            op = SQLiteEditor.UpdateDatabaseTableWithDataTable(PathDB, MyTable, "TotDerPos", False, "ExtData", Support.SystemHelper.ConfigFileName)
            Try

                While Not op.IsFinished    ' Wait until the update is completed but do not block the form
                    Application.DoEvents()
                    PB1.Value = op.CurrentProgress
                End While
            Catch ee As Exception

                ' An exception while polling is shown and ends the import with False before any
                ' schema step runs.
                Dim result As Integer = MsgBox(ee.Message)
                Return False

            End Try

            ' The schema steps follow the data load in this order. CreateStatTable adds
            ' StatCodeUtil only when CodeUtil exists, which the JSON import above may have
            ' created.
            Dim res As Boolean = Support.ApplicationUpdater.RunSchemaScript(PathDB, PB1)
            Call CreateStatTable(PathDB)
            Call Support.ApplicationUpdater.UpgradeDatabaseSchema(PathDB)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Pulls the "Codes" and "Noms" arrays out of the JSON text by regular expressions and loads
    ''' them as rows into the CodeUtil table. It returns False only when polling the table update
    ''' throws; file or regex errors propagate to the caller.
    ''' </summary>
    Friend Function ImportRegexRecords(ByVal FileJson As String) As Boolean
        Dim TextJson As String = File.ReadAllText(FileJson)
        ' Only the text between "[" and the first "]" after "Codes" is captured. Each entry is a
        ' quoted string taken without its quotes, or a bare value up to the next comma or
        ' whitespace.
        Dim RegCode As Regex = New Regex("""Codes""\s*:\s*\[([^\]]*)\]")
        Dim MatchCode As Match = RegCode.Match(TextJson)
        Dim ListCode As ArrayList = New ArrayList()
        If MatchCode.Success Then
            ' For "Codes": ["R1", "R2", 7] the entry pattern yields R1, R2 and 7. Each match sets
            ' only one of its two groups, so concatenating them gives the value.
            Dim Lines As List(Of String) = Regex.Matches(MatchCode.Groups(1).Value, """([^""]*)""|([^,\s""]+)").Cast(Of Match)().Select(Function(l) l.Groups(1).Value & l.Groups(2).Value).ToList()
            For Each Line As String In Lines
                ListCode.Add(Line)
            Next
        End If
        Dim RegName As Regex = New Regex("""Noms""\s*:\s*\[([^\]]*)\]")
        Dim MatchName As Match = RegName.Match(TextJson)
        Dim ListName As ArrayList = New ArrayList()
        If MatchName.Success Then
            Dim Entries As List(Of String) = Regex.Matches(MatchName.Groups(1).Value, """([^""]*)""|([^,\s""]+)").Cast(Of Match)().Select(Function(n) n.Groups(1).Value & n.Groups(2).Value).ToList()
            For Each Entry As String In Entries
                Dim ind As Integer = ListName.Add(Entry)
            Next
        End If
        Dim TableCode As DataTable = New DataTable()
        TableCode.Columns.Add("ROULEUR", GetType(String))
        TableCode.Columns.Add("NumUtil", GetType(String))
        TableCode.Columns.Add("NomUtil", GetType(String))
        TableCode.AcceptChanges()
        Dim NumLine As Integer = 0
        Dim RowCode As DataRow
        ' Codes and names are paired by position, and NumUtil is the zero-based position as text:
        ' codes R1, R2 with names N1, N2 give rows (R1, 0, N1) and (R2, 1, N2).
        For i As Integer = 0 To ListCode.Count - 1
            RowCode = TableCode.NewRow()
            RowCode("ROULEUR") = ListCode(i)
            RowCode("NumUtil") = NumLine.ToString
            RowCode("NomUtil") = ListName(i)
            TableCode.Rows.Add(RowCode)
            NumLine += 1
        Next
        TableCode.AcceptChanges()
        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        ' CodeUtil is created first if absent, so the update below has a target table with these
        ' three text columns.
        Dim Sql As String = "CREATE TABLE IF NOT EXISTS "
        Sql += "CodeUtil (ROULEUR TEXT, NumUtil TEXT, NomUtil TEXT"
        Sql += ")"
        SQLiteEditor.ExecuteCommand(PathDB, Sql, "ExtData", Support.SystemHelper.ConfigFileName)
        PB1.Value = 0
        PB1.Maximum = 100
        Dim op As SQLiteEditor.OperationResult
        op = SQLiteEditor.UpdateDatabaseTableWithDataTable(PathDB, TableCode, "CodeUtil", True, "ExtData", Support.SystemHelper.ConfigFileName)
        Try
            While Not op.IsFinished    ' Wait until the update is completed but do not block the form
                Application.DoEvents()
                PB1.Value = op.CurrentProgress
            End While
        Catch ee As Exception
            Dim result As Integer = MsgBox(ee.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Creates an empty StatCodeUtil table with the CodeUtil layout, but only when CodeUtil exists.
    ''' It returns True when the create command ran, and False when CodeUtil is absent or an error
    ''' was shown.
    ''' </summary>
    Friend Function CreateStatTable(ByVal PathDB As String) As Boolean
        Try
            Dim Sql As String = ""
            If SQLiteEditor.TableExists(PathDB, "CodeUtil", "ExtData", Support.SystemHelper.ConfigFileName) Then
                Sql = "CREATE TABLE IF NOT EXISTS "
                Sql += "StatCodeUtil (ROULEUR TEXT, NumUtil TEXT, NomUtil TEXT"
                Sql += ")"
                SQLiteEditor.ExecuteCommand(PathDB, Sql, "ExtData", Support.SystemHelper.ConfigFileName)
                Return True
            End If
        Catch ex As Exception
            Dim result As Integer = MsgBox(ex.Message)
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Produces a converted copy of one source CSV in the temp folder, under a unique name built
    ''' from the Tpda prefix and .csv extension, and returns that copy's path; the import reads it
    ''' and later deletes it.
    ''' </summary>
    Private Function GetlocalFileCSV(ByVal FileSrc As String) As String
        Dim FileDest As String
        Dim TempDir As String = Path.GetTempPath()
        Dim Prefix As String = "Tpda"
        Dim Extension As String = ".csv"
        FileDest = Support.SystemHelper.BuildUniqueFileName(TempDir, Prefix, Extension)
        FileDest = TempDir + "\" + FileDest
        Dim ret As Boolean = ClassLibrary1.UserControl1.LmRear(FileSrc, FileDest)
        Return FileDest
    End Function

    ''' <summary>
    ''' Same temp-file naming as GetlocalFileCSV, but the copy is produced by ReadGerm.
    ''' </summary>
    Private Function GetlocalFileGerm(ByVal FileSrc As String) As String
        Dim FileDest As String
        Dim TempDir As String = Path.GetTempPath()
        Dim Prefix As String = "Tpda"
        Dim Extension As String = ".csv"
        FileDest = Support.SystemHelper.BuildUniqueFileName(TempDir, Prefix, Extension)
        FileDest = TempDir + "\" + FileDest
        Dim ret As Boolean = ClassLibrary1.UserControl1.ReadGerm(FileSrc, FileDest)
        Return FileDest
    End Function

    ''' <summary>
    ''' Callback from the directory scan: shows the current file name without extension in LabFind
    ''' and repaints the label at once.
    ''' </summary>
    Private Sub GetFile(ByVal FileName As String)
        LabFind.Text = "Fichier : " + Path.GetFileNameWithoutExtension(FileName)
        LabFind.Refresh()
    End Sub

    ''' <summary>
    ''' Progress callback from the directory scan; the counts are ignored and only pending window
    ''' messages are processed.
    ''' </summary>
    Private Sub UpdateProgress(ByVal Done As Integer, ByVal Total As Integer)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Parses a semicolon-separated file whose first line holds the headers, keeps the known
    ''' columns under their database names, and converts time and scaled values. It returns the rows
    ''' newer than DateMin sorted by DateTime. Any error is shown in a message box and Nothing is
    ''' returned.
    ''' </summary>
    Friend Function LoadCsvTable(ByVal FileName As String, ByVal IsHeader As Boolean, ByRef PB As ProgressBar, ByVal DateMin As String) As DataTable
        Try
            Dim ListCol As ArrayList = New ArrayList()
            Dim ListNewCol As ArrayList = New ArrayList()
            ' ListCol and ListNewCol are parallel: the header at index i of ListCol is renamed to
            ' entry i of ListNewCol, so Timestamp becomes DateTime and Operator becomes ROULEUR.
            ListCol.Add("Timestamp")
            ListCol.Add("Operator")
            ListCol.Add("Machine")
            ListCol.Add("Site")
            ListCol.Add("StemNumber")
            ListCol.Add("Species")
            ListCol.Add("Diameter")
            ListCol.Add("Length")
            ListCol.Add("Volume")
            ListCol.Add("CycleTime")
            ListCol.Add("RewindTime")
            ListCol.Add("FuelConsumption")
            ListCol.Add("Temperature")
            ListNewCol.Add("DateTime")
            ListNewCol.Add("ROULEUR")
            ListNewCol.Add("Engin")
            ListNewCol.Add("Chantier")
            ListNewCol.Add("NumTige")
            ListNewCol.Add("Essence")
            ListNewCol.Add("Diametre")
            ListNewCol.Add("Longueur")
            ListNewCol.Add("Volume")
            ListNewCol.Add("CycleTimeMs")
            ListNewCol.Add("REWIND_TIME")
            ListNewCol.Add("Diesel")
            ListNewCol.Add("Temperature")
            Dim StrReader As System.IO.StreamReader = New System.IO.StreamReader(FileName)
            Dim Line As String = StrReader.ReadLine()
            Dim Headers As String() = Line.Split(";"c)
            Dim MyTable As DataTable = New DataTable()
            Dim Row As DataRow
            Dim NbLine As Integer
            ' Columns are created from the header text with the default String type, so every
            ' value is held as text until converted below.
            For Each Header As String In Headers
                MyTable.Columns.Add(New DataColumn(Header))
            Next
            MyTable.AcceptChanges()
            NbLine = 0
            PB.Value = 0
            ' 75000 is only a ceiling for the bar: when it is reached the bar drops back to 0 and
            ' keeps counting, so long files cycle it.
            PB.Maximum = 75000
            Do While True
                Line = StrReader.ReadLine()
                NbLine += 1
                ' ReadLine returns Nothing at the end, which VB compares equal to String.Empty.
                ' Blank lines inside the file are skipped, and the loop ends only once the stream
                ' is exhausted.
                If Line <> String.Empty Then
                    Row = MyTable.NewRow()
                    Row.ItemArray = Line.Split(";"c)
                    ' A line joins the table only when its first field is numeric, which drops
                    ' non-data lines such as the header each merged file brings along. A line with
                    ' more fields than columns throws and ends the whole parse.
                    If IsNumeric(Row(0)) Then MyTable.Rows.Add(Row)
                Else
                    If StrReader.EndOfStream Then
                        Exit Do
                    End If
                End If
                If PB.Value < PB.Maximum Then
                    PB.Value += 1
                    System.Windows.Forms.Application.DoEvents()
                Else
                    PB.Value = 0
                End If
            Loop
            StrReader.Close()
            MyTable.AcceptChanges()
            ' Each header in ListCol must be present: a missing one gives IndexOf -1, and the
            ' lookup throws, ending the parse through the Catch below.
            For i As Integer = 0 To ListCol.Count - 1
                MyTable.Columns.Item(MyTable.Columns.IndexOf(ListCol(i))).ColumnName = ListNewCol(i)
            Next
            MyTable.AcceptChanges()
            ' Columns not in ListNewCol are removed from the end backwards, so removing one does
            ' not shift the indices still to be visited.
            For i As Integer = MyTable.Columns.Count - 1 To 0 Step -1
                If ListNewCol.IndexOf(MyTable.Columns(i).ColumnName) < 0 Then MyTable.Columns.Remove(MyTable.Columns(i))
            Next
            MyTable.AcceptChanges()
            Dim NbRow As Integer = 0
            PB.Value = 0
            PB.Maximum = MyTable.Rows.Count + 10
            For Each RowData As DataRow In MyTable.Rows
                ' Short lines leave trailing fields DBNull, and those are skipped here. DateTime
                ' holds Unix epoch seconds; Val turns the text into a number, and the result is
                ' stored as "yyyy-MM-dd HH:mm:ss" text, whose string order matches time order.
                If Not IsDBNull(RowData("DateTime")) Then
                    RowData("DateTime") = New DateTime(1970, 1, 1).AddSeconds(Val(RowData("DateTime"))).ToString("yyyy-MM-dd HH:mm:ss")
                End If
                ' Diesel and Temperature arrive in tenths: a stored "125" becomes 12.5.
                If Not IsDBNull(RowData("Diesel")) Then RowData("Diesel") = RowData("Diesel") / 10
                If Not IsDBNull(RowData("Temperature")) Then RowData("Temperature") = RowData("Temperature") / 10
                If PB.Value < PB.Maximum Then
                    PB.Value += 1
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next
            MyTable.AcceptChanges()
            Dim MyView As DataView = New DataView()
            ' The filter compares text, which works because DateTime now has a fixed year-first
            ' format; DateMin must use the same format. An empty DateMin keeps every row, only
            ' sorted.
            If DateMin <> "" Then
                MyView = New DataView(MyTable, "DateTime > '" + DateMin + "'", "DateTime ASC", DataViewRowState.CurrentRows)
            Else
                MyView = New DataView(MyTable)
                MyView.Sort = "DateTime ASC"
            End If
            MyTable = MyView.ToTable()
            MyTable.AcceptChanges()
            Return MyTable
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the largest DateTime in TotDerPos as text, using TableTotDPExists and a direct
    ''' SQLiteConnection. When the table is missing it returns now minus 100 days in yyyy-MM-dd
    ''' HH:mm:ss form. Unlike GetTotDPDateMaxEditor, an empty MAX value on an existing table comes
    ''' back as an empty string.
    ''' </summary>
    Private Function GetTotDPDateMax(ByVal PathDB As String) As String
        Dim DateMax As String
        Dim connectionString As String = c_EcritBase_oleDB & PathDB
        Dim sql As String
        Dim dt_max As DataTable
        Dim DateDefault As DateTime
        If TableTotDPExists(PathDB) Then
            Using cnx As New System.Data.SQLite.SQLiteConnection()
                cnx.ConnectionString = connectionString
                sql = "SELECT MAX(DateTime) AS DateMax FROM TotDerPos"
                Try
                    ' If this open fails, the Fill below opens the closed connection itself, so
                    ' the failure surfaces there as an exception to the caller.
                    If cnx.State = ConnectionState.Closed Then
                        cnx.Open()
                    End If
                Catch ex As Exception
                End Try
                dt_max = New DataTable
                Using da As New System.Data.SQLite.SQLiteDataAdapter(sql, cnx)
                    Dim nb As Integer = da.Fill(dt_max)
                    If dt_max.Rows.Count > 0 Then
                        DateMax = dt_max.Rows(0).Item("DateMax").ToString
                    Else
                        DateDefault = DateAndTime.Now
                        DateDefault = DateDefault.AddDays(-100)
                        DateMax = DateDefault.ToString("yyyy-MM-dd HH:mm:ss")
                    End If
                End Using
            End Using
        Else
            DateDefault = DateAndTime.Now
            DateDefault = DateDefault.AddDays(-100)
            DateMax = DateDefault.ToString("yyyy-MM-dd HH:mm:ss")
        End If
        Return DateMax
    End Function

    ''' <summary>
    ''' Same result as GetTotDPDateMax but through SQLiteEditor with the ExtData configuration. It
    ''' also falls back to 100 days ago when the table exists but MAX(DateTime) is empty.
    ''' </summary>
    Private Function GetTotDPDateMaxEditor(ByVal PathDB As String) As String
        Dim DateMax As String
        Dim connectionString As String = c_EcritBase_oleDB & PathDB
        Dim sql As String
        Dim dt_max As DataTable
        Dim DateDefault As DateTime
        If SQLiteEditor.TableExists(PathDB, "TotDerPos", "ExtData", Support.SystemHelper.ConfigFileName) Then
            sql = "SELECT MAX(DateTime) AS DateMax FROM TotDerPos"
            dt_max = SQLiteEditor.ExecuteQuery(PathDB, sql, "ExtData", Support.SystemHelper.ConfigFileName, True)
            If dt_max.Rows.Count > 0 AndAlso dt_max.Rows(0).Item("DateMax").ToString <> "" Then
                DateMax = dt_max.Rows(0).Item("DateMax").ToString
            Else
                DateDefault = DateAndTime.Now
                DateDefault = DateDefault.AddDays(-100)
                DateMax = DateDefault.ToString("yyyy-MM-dd HH:mm:ss")
            End If
        Else
            ' When TotDerPos is missing, the returned date is 100 days ago. FindAndDatabaseRenvalia
            ' then turns that into a cutoff 230 days back (100 + 100 + 30), and LoadCsvTable keeps
            ' only rows from the last 100 days.
            DateDefault = DateAndTime.Now
            DateDefault = DateDefault.AddDays(-100)
            DateMax = DateDefault.ToString("yyyy-MM-dd HH:mm:ss")
        End If
        Return DateMax
    End Function

    ''' <summary>
    ''' Lists the database's tables through GetSchema and compares upper-cased names, so TotDerPos
    ''' is found in any letter case. Any error, including a failed open, yields False.
    ''' </summary>
    Private Function TableTotDPExists(ByVal PathDB As String) As Boolean
        Dim ListTable As ArrayList = New ArrayList()
        Dim ListTmp As ArrayList = New ArrayList()
        Try
            Dim SchemaTable As DataTable
            Dim connectionString As String = c_EcritBase_oleDB & PathDB
            Dim cnx As New System.Data.SQLite.SQLiteConnection()
            cnx.ConnectionString = connectionString
            If cnx.State = ConnectionState.Closed Then
                cnx.Open()
            End If
            SchemaTable = cnx.GetSchema("Tables")
            cnx.Dispose()
            For Each RowTable As DataRow In SchemaTable.Rows
                ListTable.Add(RowTable("TABLE_NAME").ToString.ToUpper)
            Next
            If ListTable.IndexOf("TotDerPos".ToUpper) > -1 Then
                Return True
            End If
            Return False
        Catch ex As Exception
        Finally
            GC.Collect()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Copies the Renvalia database file into ArchDir as RenvaliaDbase.bak and, when present,
    ''' Renvalia.log from the same folder as Renvalia.log.bak, overwriting earlier backups. It does
    ''' nothing when ArchDir or the database file is missing, and returns Nothing on every path.
    ''' </summary>
    Private Function SaveArchiveRenvalia() As DataTable
        Dim ArchDir As String = My.Settings.ArchDir
        If Not System.IO.Directory.Exists(ArchDir) Then
            Return Nothing
        ElseIf System.IO.File.Exists(My.Settings.RenvaliaDbase) Then
            Dim PathLog As String = Path.Combine(Path.GetDirectoryName(My.Settings.RenvaliaDbase), "Renvalia.log")
            Try
                Dim PathSrc As String = My.Settings.RenvaliaDbase
                Try
                    ' The database is copied before the log is checked, so a missing log still
                    ' leaves a fresh database backup, with a not-found message instead of the
                    ' success one.
                    File.Copy(My.Settings.RenvaliaDbase, Path.Combine(ArchDir, "RenvaliaDbase.bak"), True)
                    If File.Exists(PathLog) Then
                        File.Copy(PathLog, Path.Combine(ArchDir, "Renvalia.log.bak"), True)
                        If My.Settings.UseFrench Then
                            Dim result As Integer = MsgBox(ChrW(13) & "Sauvegarde effectuée !", MsgBoxStyle.Information, "Sauvegarde")
                        Else
                            MsgBox(ChrW(13) & "Operation performed successfully !", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        End If
                    Else
                        If My.Settings.UseFrench Then
                            Dim result As Integer = MsgBox(ChrW(13) & "Fichier introuvable", MsgBoxStyle.Information, "Sauvegarde")
                        Else
                            Dim result As Integer = MsgBox("Dir Not found", MsgBoxStyle.Information, "Backup")
                        End If
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Backup")
                End Try
            Catch ex As Exception
                Dim result As Integer = MsgBox(ex.Message, MsgBoxStyle.Information, "Backup")
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the whole number of days between now and the newest TotDerPos date: a last date 3.5
    ''' days ago shows 3.
    ''' </summary>
    Private Sub ShowDaysSinceLastData(ByVal sender As Object, ByVal e As EventArgs)
        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        Dim LastDay As DateTime
        Dim dateStr As String = GetTotDPDateMax(PathDB)
        LastDay = DateTime.Parse(dateStr)
        Dim result As Integer = MsgBox(DateAndTime.Now.Subtract(LastDay).Days.ToString)
    End Sub

    Private Sub ButExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButExport.Click

        ' In Renvalia mode new files are imported before the stick dialog opens. The export stops
        ' when the work directory is missing.
        If My.Settings.UseRenvalia = True Then
            If Directory.Exists(My.Settings.RenvaliaWorkDir) = True Then
                FindAndDatabaseRenvalia()
            Else
                If My.Settings.UseFrench = True Then
                    MsgBox(ChrW(13) & "Le répertoire n'est pas correctement renseigné !" & ChrW(13) &
                           "Arrêt de l'opération en cours ",
                           MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                Else
                    MsgBox(ChrW(13) & "Directory is not valide !" & ChrW(13) &
                           "Operation Aborted ",
                           MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                End If
                Exit Sub
            End If
        Else

            ' Outside Renvalia mode, ValidateDatabases runs over the chosen date range with PB1
            ' before the drive dialog opens.
            Support.ApplicationUpdater.ValidateDatabases(DateStart.Text, DateStop.Text, PB1)

        End If
        Dim TextControle As String
        ' FrmUSBStick is shown with only its save button; this export opens it with _folderBackup
        ' False, the Excel export with True.
        Dim form_SelRef As New FrmUSBStick
        form_SelRef.ButSave.Visible = True
        form_SelRef.ButSelect.Visible = False
        form_SelRef._folderBackup = False
        form_SelRef.ShowDialog()
        TextControle = form_SelRef._selectedDrive
        form_SelRef.Dispose()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Available only with UseLogMax. The user may first run a full refresh by answering Yes. The
    ''' workbook is then built, and only if that succeeds does the drive dialog open.
    ''' </summary>
    Private Sub ButExp_Excel_Click(sender As Object, e As EventArgs) Handles ButExp_Excel.Click
        If Not My.Settings.UseLogMax Then
            If My.Settings.UseFrench = True Then
                Dim result As Integer = MsgBox(ChrW(13) & "Cette options n'est pas disponible avec le produit standard" & ChrW(13),
                                              MsgBoxStyle.Information, "GSF Nav")
            Else
                Dim result As Integer = MsgBox(ChrW(13) & "This Option is not available for this Product",
                                               MsgBoxStyle.Information, "GSF NAV")
            End If
            Exit Sub
        End If
        Dim infomsg As String = ChrW(13) & ChrW(13) & "Traitement Long mais effectif !"
        If My.Settings.UseFrench = False Then infomsg = ChrW(13) & ChrW(13) & "Long Process but effective !"
        Dim result0 As Integer = MsgBox(infomsg, MsgBoxStyle.YesNo, "GSF Nav")
        ' Answering No skips the refresh and exports whatever TotDerPos already holds for the
        ' range.
        If result0 = MsgBoxResult.Yes Then ButRefresh_Click(sender, e)
        If Not (StatProdExcel()) Then Exit Sub

        Dim TextControle As String

        Dim form_SelRef As New FrmUSBStick
        form_SelRef.ButSave.Visible = True
        form_SelRef.ButSelect.Visible = False
        form_SelRef._folderBackup = True
        form_SelRef.ShowDialog()
        TextControle = form_SelRef._selectedDrive
        form_SelRef.Dispose()
        GC.Collect()


    End Sub

    ''' <summary>
    ''' Recomputes the totals in LabProd over the rows left visible by the grid filter. It needs
    ''' CycleTimeMs to exist. If CYCLE_TIME, REWIND_TIME or Effective_Cutting_time is missing, the
    ''' lookup throws, the error is swallowed, and LabProd keeps its old text.
    ''' </summary>
    Private Sub GrdStat_AfterFilter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdStat.AfterFilter
        Try

            Dim pm12 As Integer = 0
            Dim DoEng As Double = 0
            Dim ssDoFauche As Double = 0
            Dim BrutCubeTps As Double = 0

            If Not (GrdStat.Cols.IndexOf("CycleTimeMs") > -1) Then Exit Try

            For i As Integer = 1 To GrdStat.Rows.Count - 1
                If GrdStat.Rows(i).IsVisible = True Then
                    ' pm12 is an Integer, so CycleTimeMs values are converted and summed as whole
                    ' numbers: visible values 100 and 250 give "Fonctionnement: 350".
                    If Not (IsDBNull(GrdStat.Item(i, "CycleTimeMs"))) Then pm12 += GrdStat.Item(i, "CycleTimeMs")
                    If Not (IsDBNull(GrdStat.Item(i, "CYCLE_TIME"))) Then DoEng += GrdStat.Item(i, "CYCLE_TIME")
                    If Not (IsDBNull(GrdStat.Item(i, "REWIND_TIME"))) Then ssDoFauche += GrdStat.Item(i, "REWIND_TIME")
                    If Not (IsDBNull(GrdStat.Item(i, "Effective_Cutting_time"))) Then BrutCubeTps += GrdStat.Item(i, "Effective_Cutting_time")
                End If
            Next
            LabProd.Text = "Fonctionnement: " + pm12.ToString + "   Productivité : " + BrutCubeTps.ToString + "/"
            LabProd.Text = LabProd.Text + ssDoFauche.ToString + " ( - " + DoEng.ToString + ")"
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the two tables for the workbook and writes them through RecopImportExcel into
    ''' TpdaStat_Export.xlsx in the project folder, using TpdaStat.xls beside the executable as the
    ''' model. It returns False when no measurement table comes back, for example when Entity is
    ''' missing.
    ''' </summary>
    Private Function StatProdExcel() As Boolean
        Dim MyDataTableReleve As DataTable = TroUnGrosTabTot(False)
        Dim MyDataTableRef As DataTable = TroUnGrosTabTot(True)
        If Not (MyDataTableReleve Is Nothing) Then

            Dim liste As ArrayList = New ArrayList()
            Dim ind As Integer = liste.Add(c_NomTableLogRef.ToUpper)
            Dim PathExport As String = Path.Combine(My.Settings.PathProjet, "TpdaStat_Export.xlsx")
            Dim modelPath As String = Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "TpdaStat.xls")
            Return RecopImportExcel(MyDataTableReleve, MyDataTableRef, PathExport, modelPath, liste)


        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs one script against the project database: ALTER statements that add FlexCel columns to
    ''' TotDerPos, then a SELECT of the TotDerPos rows whose DAY lies between the date pickers'
    ''' text. The reference variant drops HeadReference and Commentaire from the result, and Nothing
    ''' is returned when Entity is absent.
    ''' </summary>
    Private Function TroUnGrosTabTot(ByVal IsTabRef As Boolean) As DataTable
        Dim temp_name As String = Path.GetTempFileName()
        File.Delete(temp_name)

        Dim PathDB As String = Path.Combine(My.Settings.PathProjet, ViewPoints.TPDA_DB)
        If SQLiteEditor.TableExists(PathDB, "Entity", "ExtData", Support.SystemHelper.ConfigFileName) = True Then
            Dim strinsertTableFinal As String = StrExceTabToutImportExcel()
            If IsTabRef = True Then strinsertTableFinal = StrExceTabToutImportExcelRef()
            Dim dt_Final0 As DataTable = SQLiteEditor.ExecuteQuery(PathDB, strinsertTableFinal, "ExtData", Support.SystemHelper.ConfigFileName, True)
            If IsTabRef = True AndAlso dt_Final0 IsNot Nothing Then
                If dt_Final0.Columns.Contains("HeadReference") Then dt_Final0.Columns.Remove("HeadReference")
                If dt_Final0.Columns.Contains("Commentaire") Then dt_Final0.Columns.Remove("Commentaire")
            End If
            Return dt_Final0

        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Builds the measurement query: sixteen ALTER TABLE statements, each ended by
    ''' ComSQLite.Endinstruct, then the DAY-range SELECT ordered by DAY and ROULEUR. The range
    ''' compares text, so the pickers' text must sort in date order.
    ''' </summary>
    Private Function StrExceTabToutImportExcel() As String
        Dim strEnvoieCBase As String = ""
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_UpperFirstDayWithoutLog] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_FirstFauche] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_CubeMassif] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_LastFaucheEnd] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_LastAbattageEnd] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsDeplacefauche] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsPosition] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsFauche] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsRef] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_CubeTotal] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FLEXCEL_MachKM] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FLEXCEL_CubeH] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FLEXCEL_Diesel] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FLEXCEL_Diesel_Ref] Text " & ComSQLite.Endinstruct

        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_HeadReference] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_Commentaire] Text " & ComSQLite.Endinstruct
        strEnvoieCBase = strEnvoieCBase + "SELECT * FROM TotDerPos WHERE DAY >= '" + DateStart.Text + "' AND DAY <= '" + DateStop.Text + "'"
        strEnvoieCBase += " ORDER BY DAY, ROULEUR" & ComSQLite.Endinstruct
        Return strEnvoieCBase
    End Function
    ''' <summary>
    ''' Returns six ALTER TABLE statements for further FlexCel columns; the If and Nothing checks
    ''' after them leave the text unchanged, since it is already set.
    ''' </summary>
    Private Function StrCreateColFlexCel() As String
        Dim strEnvoieCBase As String = "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_CycleTime] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [LanguesPos] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_NbTiges] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_Volume] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsMachine] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_TpsMoteur] Text " & ComSQLite.Endinstruct
        strEnvoieCBase = If(strEnvoieCBase, "")

        Dim strEnvoieCBase0 As String = strEnvoieCBase
        If strEnvoieCBase Is Nothing Then strEnvoieCBase0 = ""
        strEnvoieCBase = strEnvoieCBase0
        strEnvoieCBase = If(strEnvoieCBase, "")

        Return strEnvoieCBase
    End Function
    ''' <summary>
    ''' Reference query: only two ALTER statements, and rows ordered by DAY alone.
    ''' </summary>
    Private Function StrExceTabToutImportExcelRef() As String
        Dim strEnvoieCBase As String = ""
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_UpperFirstDayWithoutLog] Text " & ComSQLite.Endinstruct
        strEnvoieCBase += "ALTER TABLE TotDerPos ADD COLUMN [FlexCel_LastAbattageEnd] Text " & ComSQLite.Endinstruct
        strEnvoieCBase = strEnvoieCBase + "SELECT * FROM TotDerPos WHERE DAY >= '" + DateStart.Text + "' AND DAY <= '" + DateStop.Text + "'"
        strEnvoieCBase += " ORDER BY DAY" & ComSQLite.Endinstruct
        Return strEnvoieCBase
    End Function

    ''' <summary>
    ''' Writes DtReleve to the Releve sheet and DtRef to the Reference sheet of the model workbook,
    ''' activates Synthese and saves to PathExcel. Any existing export is deleted first; an error
    ''' there or later is shown and False is returned.
    ''' </summary>
    Private Function RecopImportExcel(ByVal DtReleve As DataTable, ByVal DtRef As DataTable, ByVal PathExcel As String, ByVal PathModel As String, ByVal ListeTable As ArrayList) As Boolean
        Dim NumSheet As Integer
        Try
            Dim FileExport As String = PathExcel
            Dim Xls As XlsFile
            Dim ListCol As ArrayList
            Dim MyTable As DataTable
            Dim Col As DataColumn
            Dim RowData As DataRow
            Dim NumCol, NumRow As Integer
            Dim CellRange As TXlsCellRange
            Try
                If File.Exists(FileExport) Then
                    File.Delete(FileExport)
                End If
            Catch ex As Exception
                Dim result As Integer = MsgBox(ex.Message)
                Return False
            End Try
            Xls = New XlsFile()
            Xls.RecalcMode = CType(3, TRecalcMode)
            Xls.Open(PathModel)
            Try
                ' If the lookup throws, NumSheet keeps its earlier value, which is 0 for this
                ' first lookup.
                NumSheet = Xls.GetSheetIndex("Releve", False)
            Catch ex As Exception
            End Try
            ListCol = New ArrayList()
            ListCol.Add("DateTime".ToUpper)
            ListCol.Add("Engin".ToUpper)
            ListCol.Add("Chantier_Nom".ToUpper)
            ListCol.Add("ROULEUR".ToUpper)
            ListCol.Add("Essence".ToUpper)
            ListCol.Add("Diametre".ToUpper)
            ListCol.Add("Longueur".ToUpper)
            ListCol.Add("REWIND_TIME".ToUpper)
            ListCol.Add("Volume".ToUpper)
            ListCol.Add("Cubage".ToUpper)
            ListCol.Add("Productivite".ToUpper)
            ListCol.Add("Duree".ToUpper)
            ListCol.Add("Distance".ToUpper)
            ListCol.Add("Diesel".ToUpper)
            ListCol.Add("Diesel_Ref".ToUpper)
            ListCol.Add("Commentaire".ToUpper)
            ListCol.Add("Au".ToUpper)
            Xls.ActiveSheet = NumSheet
            MyTable = DtReleve
            NumCol = 0
            NumRow = 1
            ' Row 1 receives the table's column names in table order, overwriting the model's
            ' header cells.
            For Each Col In MyTable.Columns
                NumCol += 1
                Xls.SetCellValue(1, NumCol, Col.ColumnName)
            Next
            ' Data is written from row 3 down. The first row copies model row 2 into row 3, and
            ' every later row copies row 3, because CellRange moves to A3:BZ3, so formats and
            ' formulas follow each inserted row.
            CellRange = New TXlsCellRange("A2:BZ2")
            PB1.Visible = True
            PB1.Value = 0
            PB1.Maximum = MyTable.Rows.Count + 1
            ' Above one million rows the user may cancel the whole export, which returns False
            ' without saving.
            If MyTable.Rows.Count > 1000000 Then
                If MsgBox(ChrW(13) & "Le nombre de lignes dépasse 1 000 000, seules les premières lignes seront exportées." & ChrW(13) & "Continuer ?",
                          MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Export Excel") <> MsgBoxResult.Ok Then
                    Return False
                End If
            End If
            For Each RowData In MyTable.Rows
                NumRow += 1
                ' At most 999,999 rows are written: NumRow starts at 1, is 2 for the first row,
                ' and the loop stops once it passes 1,000,000.
                If NumRow > 1000000 Then
                    Exit For
                End If
                NumCol = 0
                Xls.InsertAndCopyRange(CellRange, NumRow + 1, 1, 1, CType(2, TFlxInsertMode))
                For Each Col In MyTable.Columns
                    NumCol += 1
                    Xls.SetCellValue(NumRow + 1, NumCol, RowData(Col.ColumnName))
                Next
                CellRange = New TXlsCellRange("A3:BZ3")
                If PB1.Value < PB1.Maximum Then
                    PB1.Value += 1
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            ' After the data is written, model row 2 is deleted, then a second range is deleted at
            ' row NumRow + 1, derived from the last written row.
            CellRange = New TXlsCellRange("A2:BZ2")
            Xls.DeleteRange(CellRange, CType(4, TFlxInsertMode))
            CellRange = New TXlsCellRange("A" + (NumRow + 1).ToString + ":BZ" + (NumRow + 1).ToString)
            Xls.DeleteRange(CellRange, CType(4, TFlxInsertMode))
            PB1.Value = 0
            PB1.Visible = False
            Try
                NumSheet = Xls.GetSheetIndex("Reference", False)
            Catch ex As Exception
            End Try
            Xls.ActiveSheet = NumSheet
            NumCol = 0
            ' NumRow restarts at 1 and CellRange stays A2:Z2, so every reference row is a copy of
            ' model row 2 inserted below the previous one.
            NumRow = 1
            MyTable = New DataTable()
            MyTable = DtRef
            For Each Col In MyTable.Columns
                NumCol += 1
                Xls.SetCellValue(1, NumCol, Col.ColumnName)
            Next
            CellRange = New TXlsCellRange("A2:Z2")
            PB1.Visible = True
            PB1.Value = 0
            PB1.Maximum = MyTable.Rows.Count + 1
            For Each RowData In MyTable.Rows
                NumRow += 1
                If NumRow > 1000000 Then
                    Exit For
                End If
                NumCol = 0
                Xls.InsertAndCopyRange(CellRange, NumRow + 1, 1, 1, CType(2, TFlxInsertMode))
                For Each Col In MyTable.Columns
                    NumCol += 1
                    Xls.SetCellValue(NumRow + 1, NumCol, RowData(Col.ColumnName))
                Next
                CellRange = New TXlsCellRange("A2:Z2")
                If PB1.Value < PB1.Maximum Then
                    PB1.Value += 1
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            CellRange = New TXlsCellRange("A2:Z2")
            Xls.DeleteRange(CellRange, CType(4, TFlxInsertMode))
            CellRange = New TXlsCellRange("A" + (NumRow + 1).ToString + ":Z" + (NumRow + 1).ToString)
            Xls.DeleteRange(CellRange, CType(4, TFlxInsertMode))
            PB1.Value = 0
            PB1.Visible = False
            Try
                NumSheet = Xls.GetSheetIndex("Synthese", False)
            Catch ex As Exception
            End Try
            Xls.ActiveSheet = NumSheet
            ' Saving to PathExcel with Synthese active leaves the model file as it was opened.
            Xls.Save(PathExcel, CType(4, TFileFormats))
            Return True
        Catch ex As Exception
            Dim result As Integer = MsgBox(ex.Message + vbCrLf + ex.StackTrace, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        Finally
            GC.Collect()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Site filter and date range are exclusive in the UI: checking the box enables the site combo
    ''' and disables both date pickers.
    ''' </summary>
    Private Sub ChkChantier_CheckedChanged(sender As Object, e As EventArgs) Handles ChkChantier.CheckedChanged
        CboChantier.Enabled = ChkChantier.Checked
        DateStart.Enabled = Not ChkChantier.Checked
        DateStop.Enabled = Not ChkChantier.Checked
    End Sub
End Class
End Namespace
