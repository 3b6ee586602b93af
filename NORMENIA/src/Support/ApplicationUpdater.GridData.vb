' Loads work records into a C1FlexGrid after first importing source data from one of three sources
' chosen by settings: a Waratah database file, a LogMate database, or the Renvalia work directory.
' LoadGridData does the whole chain in order: it validates the dates, imports, prepares the
' project SQLite schema, builds a summary table, queries records into the grid, totals column
' 112720 and updates the status label. ValidateDatabases repeats only the import step, and
' LoadGridForDate skips the import and needs the project table to exist already. The methods share
' SettingsModule.Settings, and DateStatH is saved there after a load.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports VALVOBEX

Namespace Support
    Partial Module ApplicationUpdater


        ''' <summary>
        ''' Any early Exit Sub here leaves the grid unchanged and does not save DateStatH.
        ''' </summary>
        Friend Sub LoadGridData(ByRef grid As C1FlexGrid, _
                                dateFrom As String, _
                                dateTo As String, _
                                machineId As String, _
                                allRecords As Boolean, _
                                ByRef statusLabel As Label, _
                                ByRef progressBar As ProgressBar)

            ' Becomes True only on the LogMax path, when CheckLogVersion passes and
            ' RunDatabaseUpdate returns False; the schema step below reads it.
            Dim LogFileImportedOK = False

            ' An invalid range stops the method before any import or message about sources.
            If Not ValidateDateRange(dateFrom, dateTo) Then Exit Sub

            ' UseWaratha takes priority over UseLogMax; when neither is set, project files are
            ' imported from RenvaliaWorkDir.
            If SettingsModule.Settings.UseWaratha Then
                If IO.File.Exists(SettingsModule.Settings.WaratahDbase) Then
                    ' If the Waratah import fails, the user may run RunExternalUtility, and
                    ' loading stops whichever answer is given.
                    If Not ImportWaratahDatabase(dateFrom) Then
                        If MsgBox(ResourceStrings.GetString(122000), MsgBoxStyle.YesNo, _
                                  SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
                            RunExternalUtility(progressBar)
                        End If
                        Exit Sub
                    End If
                Else
                    MsgBox(ResourceStrings.GetString(122156), MsgBoxStyle.Information, _
                           SettingsModule.Settings.NORMENIA_Version)
                    Exit Sub
                End If

            ElseIf SettingsModule.Settings.UseLogMax Then
                ' If the LogMate file is missing, nothing is imported and no message appears;
                ' loading goes on with whatever the project database already holds.
                If IO.File.Exists(SettingsModule.Settings.LogMateDbAse) Then
                    ' CheckLogVersion decides between the update path and a full
                    ' ImportLogMateData.
                    If CheckLogVersion() Then
                        If Not RunDatabaseUpdate(dateFrom, progressBar) Then
                            LogFileImportedOK = True
                        End If

                    Else
                        ImportLogMateData(dateFrom, progressBar)
                    End If
                End If
            Else
                ' A missing work directory shows a French or non-French message and stops.
                If IO.Directory.Exists(SettingsModule.Settings.RenvaliaWorkDir) Then
                    ImportProjectFiles(progressBar, True)
                Else
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox(ResourceStrings.GetString(82722), MsgBoxStyle.Information, _
                           SettingsModule.Settings.NORMENIA_Version)
                    Else
                        MsgBox(ResourceStrings.GetString(122275), MsgBoxStyle.Information, _
                               SettingsModule.Settings.NORMENIA_Version)
                    End If
                    Exit Sub
                End If
            End If

            Dim dtb As DataTable

            Try

                ' CreateSummaryTable and the table check receive this path, but the query calls
                ' below are not given it.
                Dim projectDbPath As String = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
                ' The script is skipped only when LogFileImportedOK is True and the table exists;
                ' for example, with LogFileImportedOK False it runs even if the table is present.
                ' Or does not short-circuit, so TableExists is always evaluated.
                If Not LogFileImportedOK Or Not SQLiteEditor.TableExists(projectDbPath, _
                     ResourceStrings.GetString(80055), ResourceStrings.GetString(80070), _
                     SystemHelper.ConfigFileName) Then
                    RunSchemaScript(projectDbPath, progressBar)
                End If

                ' Runs after the schema step, with the same date range and machine as the query
                ' below.
                CreateSummaryTable(dateFrom, dateTo, machineId, projectDbPath, progressBar)

                ' allRecords picks the query; both results become the grid's data source and feed
                ' the sum.
                If allRecords Then
                    dtb = QueryLogRecords(dateFrom, dateTo, machineId, progressBar)
                    grid.DataSource = dtb
                Else
                    dtb = QueryFilteredRecords(dateFrom, dateTo, machineId, progressBar)
                    grid.DataSource = dtb
                End If

                Dim SumTotalDist = 0.0
                ' DBNull cells are skipped and other values are added to the Double late-bound, so
                ' values 12.5, DBNull and 3 give 15.5. A value that cannot convert throws into the
                ' Catch.
                For Each rowLue As DataRow In dtb.Rows
                    If Not IsDBNull(rowLue.Item(ResourceStrings.GetString(112720))) Then
                        SumTotalDist += rowLue.Item(ResourceStrings.GetString(112720))
                    End If
                Next

                grid.AutoSizeCols()

                ' Row 0 of the grid is its fixed header row, so a count of 1 means the query
                ' returned no records.
                If grid.Rows.Count > 1 Then
                    UpdateStatusLabel(dateFrom, dateTo, machineId, statusLabel, SumTotalDist, progressBar)

                Else
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox(ResourceStrings.GetString(111882), MsgBoxStyle.Information, _
                               SettingsModule.Settings.NORMENIA_Version)
                    Else
                        MsgBox(ResourceStrings.GetString(122338), MsgBoxStyle.Information, _
                               SettingsModule.Settings.NORMENIA_Version)
                    End If
                End If
            Catch ex As Exception
                ' The Finally block still runs, but the early exit skips the DateStatH save.
                MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Exit Sub
            Finally
                ' In every path through the Try, the table reference is cleared and a full
                ' collection is forced.
                dtb = Nothing
                System.GC.Collect()
            End Try

            ' This runs after the Try block, so the date is saved only when loading did not
            ' throw.
            SettingsModule.Settings.DateStatH = dateFrom
            SettingsModule.Settings.Save()
        End Sub

        ''' <summary>
        ''' Runs the same source import as LoadGridData without touching any grid. When the Waratah
        ''' import fails, control simply falls to the end, and a missing work directory shows
        ''' message 82803 instead of 122275.
        ''' </summary>
        Friend Sub ValidateDatabases(dateFrom As String, _
                                     dateTo As String, _
                                     ByRef progressBar As ProgressBar)


            Dim LogFileImportedOK = False

            If Not ValidateDateRange(dateFrom, dateTo) Then Exit Sub

            If SettingsModule.Settings.UseWaratha Then
                If IO.File.Exists(SettingsModule.Settings.WaratahDbase) Then
                    If Not ImportWaratahDatabase(dateFrom) Then
                        If MsgBox(ResourceStrings.GetString(122000), MsgBoxStyle.YesNo, _
                                  SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
                            RunExternalUtility(progressBar)
                        End If
                    End If
                Else

                    MsgBox(ResourceStrings.GetString(122156), MsgBoxStyle.Information, _
                           SettingsModule.Settings.NORMENIA_Version)
                    Exit Sub
                End If

            ElseIf SettingsModule.Settings.UseLogMax Then
                If IO.File.Exists(SettingsModule.Settings.LogMateDbAse) Then
                    If CheckLogVersion() Then
                        If Not RunDatabaseUpdate(dateFrom, progressBar) Then
                            LogFileImportedOK = True
                        End If

                    Else
                        ImportLogMateData(dateFrom, progressBar)
                    End If
                End If
            Else
                If IO.Directory.Exists(SettingsModule.Settings.RenvaliaWorkDir) Then
                    ImportProjectFiles(progressBar, True)
                Else
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox(ResourceStrings.GetString(82722), MsgBoxStyle.Information, _
                           SettingsModule.Settings.NORMENIA_Version)
                    Else
                        MsgBox(ResourceStrings.GetString(82803), MsgBoxStyle.Information, _
                               SettingsModule.Settings.NORMENIA_Version)
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Builds one command text from eleven resource fragments and executes it against
        ''' databasePath, with progressBar passed along. Returns True whenever
        ''' ExecuteCommandWithProgress returns without throwing; callers in this file ignore the
        ''' result.
        ''' </summary>
        Friend Function RunSchemaScript(databasePath As String, _
                                        progressBar As ProgressBar) As Boolean

            Dim cmdTmp As String = ""

            ' The fragments are appended in this order with no separator added, so each fragment
            ' must carry its own spacing and statement ends.
            cmdTmp += ResourceStrings.GetString(68727)
            cmdTmp += ResourceStrings.GetString(122401)
            cmdTmp += ResourceStrings.GetString(122522)
            cmdTmp += ResourceStrings.GetString(122643)
            cmdTmp += ResourceStrings.GetString(122787)
            cmdTmp += ResourceStrings.GetString(122933)
            cmdTmp += ResourceStrings.GetString(123081)
            cmdTmp += ResourceStrings.GetString(123229)
            cmdTmp += ResourceStrings.GetString(123377)
            cmdTmp += ResourceStrings.GetString(123525)
            cmdTmp += ResourceStrings.GetString(81347)

            Call ExecuteCommandWithProgress(databasePath, cmdTmp, progressBar)


            Return True
        End Function

        ''' <summary>
        ''' Shows records that are already in the project database: no import, no schema script and
        ''' no summary table. Returns False for an invalid range, a missing table or an exception,
        ''' and True after the grid is filled.
        ''' </summary>
        Friend Function LoadGridForDate(ByRef grid As C1FlexGrid, _
                                        dateFrom As String, _
                                        dateTo As String, _
                                        machineId As String, _
                                        allRecords As Boolean, _
                                        ByRef statusLabel As Label, _
                                        progressBar As ProgressBar) As Boolean


            If Not ValidateDateRange(dateFrom, dateTo) Then Return False


            Dim projectDbPath As String = _
                    Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))

            ' A missing table means the project database was never prepared, so the user is told
            ' in French or not and nothing is queried.
            If Not SQLiteEditor.TableExists(projectDbPath, ResourceStrings.GetString(80055), _
                                          ResourceStrings.GetString(80070) _
                                          , SystemHelper.ConfigFileName) Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox(ResourceStrings.GetString(123640), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox(ResourceStrings.GetString(123715), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
                Return False
            End If

            Dim dtb As DataTable

            Try
                If allRecords Then
                    dtb = QueryLogRecords(dateFrom, dateTo, machineId, progressBar)
                    grid.DataSource = dtb
                Else
                    dtb = QueryFilteredRecords(dateFrom, dateTo, machineId, progressBar)
                    grid.DataSource = dtb
                End If

                grid.AutoSizeCols()

                ' Same sum as in LoadGridData: DBNull values are skipped.
                Dim SumTotalDist = 0.0
                For Each rowLue As DataRow In dtb.Rows
                    If Not IsDBNull(rowLue.Item(ResourceStrings.GetString(112720))) Then
                        SumTotalDist += rowLue.Item(ResourceStrings.GetString(112720))
                    End If
                Next

                ' Unlike LoadGridData, the date is saved inside the Try and before the row check,
                ' so it is saved even when no records come back, but not if an exception is thrown
                ' earlier.
                SettingsModule.Settings.DateStatH = dateFrom
                SettingsModule.Settings.Save()

                ' A count of 1 is only the header row.
                If grid.Rows.Count > 1 Then
                    UpdateStatusLabel(dateFrom, dateTo, machineId, statusLabel, SumTotalDist, progressBar)

                Else
                    If SettingsModule.Settings.UseFrench Then
                        MsgBox(ResourceStrings.GetString(111882), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                    Else
                        MsgBox(ResourceStrings.GetString(123772), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                    End If
                End If
                Return True
            Catch ex As Exception
                ' No Return follows, so the function ends with its default Boolean value, False.
                MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End Try

        End Function

        ''' <summary>
        ''' Returns the column 80467 value from the first row of query 123831, or fallback string
        ''' 43437 when the table is absent or the query returns no rows.
        ''' </summary>
        Private Function ReadLatestValue(databasePath As String) As String

            Dim connectionString As String = ResourceStrings.GetString(14581) + databasePath

            If SQLiteEditor.TableExists(databasePath, ResourceStrings.GetString(82402), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) Then

                Dim sSelect As String = ResourceStrings.GetString(123831)

                Dim dtb As DataTable
                dtb = SQLiteEditor.ExecuteQuery(databasePath, sSelect, ResourceStrings.GetString(80070), _
                                                SystemHelper.ConfigFileName, True)

                ' Only the first row is read, so which value is returned depends on the row order
                ' set by the query text.
                If dtb.Rows.Count > 0 Then
                    Return dtb.Rows(0).Item(ResourceStrings.GetString(80467)).ToString
                Else
                    Return ResourceStrings.GetString(43437)
                End If
            End If

            Return ResourceStrings.GetString(43437)
        End Function

    End Module
End Namespace
