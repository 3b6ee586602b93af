' Imports harvester production data into the project's SQLite database and shows production
' statistics for a date range in a C1FlexGrid. LoadGrid checks the range and runs at most one
' import: Waratah, LogMax or Renvalia. It then applies schema changes, refreshes the statistics,
' binds the queried records to the grid and sums one column for the progress display. For LogMax,
' QueryLogTable reads a version number from the external database, and that number decides whether
' ExportLogToSqlite copies query results into the project database or ImportLogMateData is used.
' Long-running work is polled in loops that call Application.DoEvents, so the form keeps
' repainting while progress bars update.
Imports System.Data.SQLite
Imports System.IO
Imports System.Text.RegularExpressions
Imports VALVOBEX.SQLiteEditor
Imports C1.Win.C1FlexGrid
Namespace Support
Partial Module ApplicationUpdater

#Region "Statistiques sur Production d'un Projet ou d'un Secteur"
    ''' <summary>
    ''' Only one harvester source is imported per call: Waratah wins over LogMax, which wins over
    ''' Renvalia. The force flags only turn a source on; they cannot skip one that ranks higher. With
    ''' no source enabled, the code goes straight to the statistics refresh.
    ''' </summary>
    Friend Sub LoadGrid(ByRef grid As C1FlexGrid, dateFrom As String, dateTo As String, useSingleVisit As Boolean, ByRef NbOscPrevu As Label, ByRef Prg As ProgressBar, forceLogMax As Boolean, forceWaratah As Boolean, forceRenvalia As Boolean)

        ' An invalid range exits before any import or settings save, so DateStatH keeps its
        ' previous value.
        If ValidateDateRange(dateFrom, dateTo) = False Then
            Exit Sub
        End If
        If (SettingsModule.Settings.UseWaratha Or forceWaratah) Then
            ' When the Waratah import fails, the user may launch an external utility; either way
            ' the method exits without refreshing the statistics or the grid, and the utility's
            ' result is not used.
            If (ImportWaratahTimesheet(dateFrom) = False) Then
                Dim message As String = ResourceStrings.GetString(112212)
                If (SettingsModule.Settings.UseFrench = False) Then
                    message = ResourceStrings.GetString(112368)
                End If
                Dim result As MsgBoxResult = MsgBox(message, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version)
                If (result = MsgBoxResult.Yes) Then
                    Dim loaded As Boolean = RunExternalUtility(Prg)
                End If
                Exit Sub
            End If
        Else
            If ((SettingsModule.Settings.UseLogMax Or forceLogMax)) Then
                ' Without the LogMax database file the user is told and the method exits before
                ' the refresh. When the file exists, neither import result is checked, so the
                ' refresh below runs whatever the import returned.
                If (IO.File.Exists(SettingsModule.Settings.LogMateDbAse) = True) Then
                    ' Versions of 18 or below take the direct export path. Newer versions go
                    ' through ImportLogMateData.
                    If (CheckLogVersion() = True) Then
                        Dim exported As Boolean = ExportLogToSqlite(dateFrom, Prg)
                    Else
                        Dim solved As Boolean = ImportLogMateData(dateFrom, Prg)
                    End If
                Else
                    If (SettingsModule.Settings.UseFrench) Then
                        Dim answer = MsgBox(ResourceStrings.GetString(112568), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                    Else
                        Dim answer = MsgBox(ResourceStrings.GetString(112681), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                    End If
                    Exit Sub
                End If
            Else
                If ((SettingsModule.Settings.UseRenvalia Or forceRenvalia)) Then
                    ' Renvalia import needs its work directory; a missing directory shows a
                    ' message and skips the refresh.
                    If (Directory.Exists(SettingsModule.Settings.RenvaliaWorkDir) = True) Then
                        ImportWorkFiles(Prg, False)
                    Else
                        If (SettingsModule.Settings.UseFrench) Then
                            Dim answer = MsgBox(ResourceStrings.GetString(82722), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                        Else
                            Dim answer = MsgBox(ResourceStrings.GetString(82803), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                        End If
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' This is the same project database that ExportLogToSqlite and ImportFileRecords write
        ' into.
        Dim databasePath As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        ' Schema changes and the statistics update run before the grid query, and their results
        ' are not checked.
        Dim schemaApplied = ApplySchemaChanges(databasePath)
        Dim statisticsUpdated = ExecuteStatisticsUpdate(dateFrom, dateTo, databasePath)
        Dim table As New DataTable
        ' Both query variants get the same date range and an empty filter string; only the record
        ' source differs.
        If useSingleVisit = True Then
            table = QueryLogRecords(dateFrom, dateTo, "", Prg)
            grid.DataSource = table
        Else
            table = QueryFilteredRecords(dateFrom, dateTo, "", Prg)
            grid.DataSource = table
        End If
        Dim total As Double = 0
        ' Adds one column across all rows and skips DBNull; for example, values 2.5, null and 4
        ' give a total of 6.5.
        For Each row As DataRow In table.Rows
            If (IsDBNull(row(ResourceStrings.GetString(112720))) = False) Then
                total += row(ResourceStrings.GetString(112720))
            End If
        Next
        grid.AutoSizeCols()
        ' With the grid's fixed header row counted, a count above 1 means at least one data row
        ' was loaded.
        If grid.Rows.Count > 1 Then
            UpdateProgressDisplay(dateFrom, dateTo, NbOscPrevu, total, Prg)
        Else
            If (SettingsModule.Settings.UseFrench = True) Then
                MsgBox(ResourceStrings.GetString(111882), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                Dim answer = MsgBox(ResourceStrings.GetString(81127), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End If
        End If
        ' Reached only when no early exit occurred, so the saved start date reflects a completed
        ' refresh.
        SettingsModule.Settings.DateStatH = dateFrom
        SettingsModule.Settings.Save()
    End Sub

    ''' <summary>
    ''' Returns True for version 18 or below. If the table were Nothing, version would stay at the
    ''' Integer default 0 and also count as an old version.
    ''' </summary>
    Private Function CheckLogVersion() As Boolean
        Dim query As String = ResourceStrings.GetString(112725)
        Dim versionTable As New DataTable
        versionTable = QueryLogTable(query)
        Dim version As Integer
        If (versionTable Is Nothing = False) Then
            version = versionTable.Rows(0).Item(ResourceStrings.GetString(112784))
        End If
        If (version <= 18) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies LogMax data into the project database in two passes. The first query result is
    ''' exported to one table and two commands run on it. A second query from BuildSelectQuery is
    ''' exported to another table, and four more commands follow. Every command string is assembled
    ''' from the same prefix and suffix resource pieces around its body.
    ''' </summary>
    Friend Function ExportLogToSqlite(dateFrom As String, Prg As ProgressBar) As Boolean
        Dim sql As String = ResourceStrings.GetString(112799)
        sql += ResourceStrings.GetString(112886)

        Dim table As New DataTable
        Dim connectionString As String = ResourceStrings.GetString(14581) + SettingsModule.Settings.LogMateDbAse + ResourceStrings.GetString(101661)
        Prg.Value = 0
        ' The background query reports no progress, so the bar shows a marquee until the export,
        ' which reports a value from 0 to 100 through CurrentProgress.
        Prg.Style = ProgressBarStyle.Marquee
        Dim queryResult As QueryResult = ExecuteQueryBackground(connectionString, sql, "", "", True)
        Try
            ' DoEvents keeps the UI responsive while waiting. An exception here is shown and the
            ' method continues with whatever DataTable the result holds.
            Do While Not queryResult.IsFinished
                Application.DoEvents()
            Loop
        Catch ex As Exception
            Dim answer = MsgBox(ex.Message)
        End Try

        table = queryResult.DataTable
        Prg.Style = ProgressBarStyle.Blocks
        Dim databasePath = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))

        ' An empty or missing result skips only the export; the commands that follow still run.
        If (Not table Is Nothing) Then
            If (table.Rows.Count > 0) Then
                ' The table name matches the target table name passed to the exporter.
                table.TableName = ResourceStrings.GetString(112937)
                table.AcceptChanges()
                Prg.Value = 0
                Prg.Maximum = 100
                Dim exporter As New DataTableToSQLite.DataTableToSQLite(table, ResourceStrings.GetString(112937), databasePath)
                Try
                    exporter.Start()
                    While Not exporter.IsFinished()
                        Prg.Value = exporter.CurrentProgress
                        Application.DoEvents()
                    End While
                Catch ex As Exception
                    Dim answer = MsgBox(ex.Message)
                    Return False
                Finally
                    ' The Finally block also runs on the Return False path, so the exporter is
                    ' released and a collection is forced whether or not the export succeeded.
                    exporter = Nothing
                    GC.Collect()
                End Try
            End If
        End If

        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(112962)
        sql += ResourceStrings.GetString(97271)
        ' These commands run against the project database, after the first export and before the
        ' second query.
        ExecuteCommandBackground(databasePath, sql)

        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(113077)
        sql += ResourceStrings.GetString(97271)
        Dim secondResult = ExecuteCommandBackground(databasePath, sql)
        sql = BuildSelectQuery("")
        Prg.Value = 0
        Prg.Style = ProgressBarStyle.Marquee
        ' The second query reuses the LogMax connection string, not the project database.
        queryResult = ExecuteQueryBackground(connectionString, sql, "", "", True)
        Try
            Do While Not queryResult.IsFinished
                Application.DoEvents()
            Loop
        Catch ex As Exception
            Dim answer = MsgBox(ex.Message)
        End Try
        table = queryResult.DataTable
        If Not (table Is Nothing) Then
            If (table.Rows.Count > 0) Then
                table.TableName = ResourceStrings.GetString(113138)
                table.AcceptChanges()
                Dim exporter As New DataTableToSQLite.DataTableToSQLite(table, ResourceStrings.GetString(113138), databasePath)
                Try
                    exporter.Start()
                    While Not exporter.IsFinished()
                        Prg.Value = exporter.CurrentProgress()
                        Application.DoEvents()
                    End While
                Catch ex As Exception
                    Dim answer = MsgBox(ex.Message)
                    Return False
                Finally
                    exporter = Nothing
                    GC.Collect()
                End Try
            End If
        End If

        ' The four trailing commands run in order after the second export; their results are
        ' stored but never read.
        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(113151)
        sql += ResourceStrings.GetString(113242)
        sql += ResourceStrings.GetString(113329)
        sql += ResourceStrings.GetString(113573)
        sql += ResourceStrings.GetString(97271)
        Dim thirdResult = ExecuteCommandBackground(databasePath, sql)
        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(113646)
        sql += ResourceStrings.GetString(113701)
        sql += ResourceStrings.GetString(114017)
        sql += ResourceStrings.GetString(97271)
        ExecuteCommandBackground(databasePath, sql)
        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(114114)
        sql += ResourceStrings.GetString(114316)
        sql += ResourceStrings.GetString(114452)
        sql += ResourceStrings.GetString(97271)
        Dim fifthResult = ExecuteCommandBackground(databasePath, sql)
        sql = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(114575)
        sql += ResourceStrings.GetString(114644)
        sql += ResourceStrings.GetString(97271)
        Dim sixthResult = ExecuteCommandBackground(databasePath, sql)

    End Function
#End Region

    ''' <summary>
    ''' Runs the command only when the table exists and then returns True. If the table is missing,
    ''' no Return is reached and the function yields the Boolean default False. An exception is
    ''' shown and returns False.
    ''' </summary>
    Friend Function EnsureTable(databasePath As String) As Boolean
        Try
            Dim sql As String = ""
            If (TableExists(databasePath, ResourceStrings.GetString(81364), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) = True) Then
                sql = ResourceStrings.GetString(68727)
                sql += ResourceStrings.GetString(81383)
                sql += ResourceStrings.GetString(81347)
                ExecuteCommand(databasePath, sql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
                Return True
            End If
        Catch ex As Exception
            Dim answer = MsgBox(ex.Message)
            Return False
        End Try
    End Function

#Region "Validation des Donnees Waratha"
    ''' <summary>
    ''' Reads the whole file and applies two regexes. For each match, capture group 1 is split on
    ''' line feeds only, so carriage returns stay on the lines, and empty entries are dropped.
    ''' </summary>
    Friend Function ImportFileRecords(filePath As String) As Boolean
        Dim content As String = File.ReadAllText(filePath)
        Dim firstRegex As New Regex(ResourceStrings.GetString(81188))
        Dim firstMatch As Match = firstRegex.Match(content)
        Dim firstValues As New ArrayList
        If (firstMatch.Success = True) Then
            Dim firstLines As String() = firstMatch.Groups(1).Value.Split(ControlChars.Lf)
            Dim firstFiltered As List(Of String) = firstLines.Where(Function(c) Not String.IsNullOrEmpty(c)).ToList()
            For Each line As String In firstFiltered
                firstValues.Add(line)
            Next
        End If
        Dim secondRegex As New Regex(ResourceStrings.GetString(81217))
        Dim secondMatch As Match = secondRegex.Match(content)
        Dim secondValues As New ArrayList
        If (secondMatch.Success = True) Then
            Dim secondLines As String() = secondMatch.Groups(1).Value.Split(ControlChars.Lf)
            Dim secondFiltered As List(Of String) = secondLines.Where(Function(c) Not String.IsNullOrEmpty(c)).ToList()
            For Each line As String In secondFiltered
                Dim index = secondValues.Add(line)
            Next
        End If
        Dim records As New DataTable
        Dim firstColumn = records.Columns.Add(ResourceStrings.GetString(830), GetType(String))
        Dim secondColumn = records.Columns.Add(ResourceStrings.GetString(81246), GetType(String))
        records.Columns.Add(ResourceStrings.GetString(81261), GetType(String))
        records.AcceptChanges()
        Dim counter As Integer = 0
        ' Rows pair the two lists by index, with a string counter as the middle column. For
        ' example, three values in each list give rows numbered "0", "1" and "2". The second list
        ' needs at least as many entries as the first, or the ArrayList index throws.
        For i As Integer = 0 To firstValues.Count - 1
            Dim newRow As DataRow = records.NewRow
            newRow(ResourceStrings.GetString(830)) = firstValues(i)
            newRow(ResourceStrings.GetString(81246)) = counter.ToString
            newRow(ResourceStrings.GetString(81261)) = secondValues(i)
            records.Rows.Add(newRow)
            counter += 1
        Next
        records.AcceptChanges()
        Dim databasePath = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        ' This command runs on the project database before the parsed table is written into it.
        Dim sql As String = ResourceStrings.GetString(68727)
        sql += ResourceStrings.GetString(81278)
        sql += ResourceStrings.GetString(81347)
        ExecuteCommand(databasePath, sql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
        ' The progress bar is created here and never placed on a form; it only receives
        ' CurrentProgress while waiting.
        Dim progress As New ProgressBar
        progress.Value = 0
        progress.Maximum = 100
        Dim updateResult As OperationResult = UpdateDatabaseTableWithDataTable(databasePath, records, ResourceStrings.GetString(81364), True, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
        Try
            ' Returns False only when an exception occurs while waiting; otherwise it returns True
            ' once the update reports finished.
            Do While Not updateResult.IsFinished
                Application.DoEvents()
                progress.Value = updateResult.CurrentProgress
            Loop
        Catch ex As Exception
            Dim answer = MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Uses the same connection string pieces as ExportLogToSqlite. An error while opening the
    ''' connection is ignored; Fill opens a still-closed connection itself, so such an error
    ''' surfaces from Fill. The Using blocks close the connection and adapter afterwards. The
    ''' returned table is never Nothing.
    ''' </summary>
    Private Function QueryLogTable(query As String) As DataTable
        Dim result As New DataTable
        Dim connectionString As String = ResourceStrings.GetString(14581) + SettingsModule.Settings.LogMateDbAse + ResourceStrings.GetString(101661)
        Using connection As New SQLiteConnection()
            connection.ConnectionString = connectionString
            Try
                If connection.State = ConnectionState.Closed Then
                    connection.Open()
                End If
            Catch ex As Exception
            End Try
            Using adapter As New SQLiteDataAdapter(query, connection)
                Dim filled As Integer = adapter.Fill(result)
            End Using
        End Using
        Return result
    End Function
End Module
End Namespace
