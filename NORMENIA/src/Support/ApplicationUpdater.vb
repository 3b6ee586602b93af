' Pulls timesheet records from the external source chosen in My.Settings (UseWaratha, UseLogMax or
' UseRenvalia) into the project's surveillance.sqlite, then refreshes a summary table and stores
' the cut-off date in DateStatH. Each entry point first reads the cut-off with GetLastImportDate,
' runs one importer, and only then updates the schema and rebuilds the summary. The Waratah path
' reads a Firebird database into a DataTable and hands it to DataTableToSQLite, polling until the
' export finishes. Other helpers sum billed hours from TIMESHEET over a date range and turn them
' into elapsed-hours, output-per-hour and utilisation figures, either written to a Label or
' returned as text.
Imports System.Data.OleDb

Imports System.IO
Imports System.ServiceProcess
Imports ESRI.ArcGIS.Mobile.Geodatabase
Imports Microsoft.Win32

Imports DataTableToSQLite

Namespace Support
Partial Module ApplicationUpdater

    ''' <summary>
    ''' Copies TIMESHEET rows from the Firebird file at WaratahDbase into the SURVEILLANCE table of
    ''' surveillance.sqlite under PathProjet. It returns True after the copy and index rebuild, and
    ''' False after a message box when the Firebird file is missing or any step throws.
    ''' </summary>
    Private Function ImportWaratahTimesheet(ByVal startDate As String) As Boolean
        ' Fixed at False, so only the second connection-string branch below ever runs.
        Dim useServerType As Boolean = False
        Dim query As String
        ' Only the Firebird file is checked here; whether surveillance.sqlite exists only decides
        ' which cut-off date the query uses.
        If IO.File.Exists(My.Settings.WaratahDbase) Then

            Dim timesheetTable As New DataTable

            Try


                ' Same path is the export target and the file whose indexes are rebuilt after the
                ' export.
                Dim surveillancePath = Path.Combine(My.Settings.PathProjet, "surveillance.sqlite")
                Dim pourcent As Integer


                Using connection As New FirebirdSql.Data.FirebirdClient.FbConnection
                    If useServerType Then
                        connection.ConnectionString = "ServerType=1;" &
                                                      "DataSource=localhost;" &
                                                      "Database=" &
                                        My.Settings.WaratahDbase & ";DataSource=localhost;Port=3050;" &
                "Dialect=3;Charset=NONE;"

                    Else
                        connection.ConnectionString = "User=sysdba;Password=masterkey;Database=" &
                        My.Settings.WaratahDbase & ";DataSource=localhost;Port=3050;" &
                "Dialect=3;Charset=NONE;"
                    End If


                    ' startDate is used only when surveillance.sqlite does not exist yet.
                    ' Otherwise the cut-off comes from GetLastImportDate on that file and this
                    ' query is replaced.
                    query = "SELECT * FROM TIMESHEET WHERE
                                  TIMESHEET.DATEDEBUT  >= '" & startDate & "'"

                    If IO.File.Exists(surveillancePath) Then
                        ' The filter uses >=, so rows whose DATEDEBUT equals the last import date
                        ' are fetched again on the next run. Either way the text passes through
                        ' Database_Query_To_ExecuteSQL, and its result is what the adapter runs.
                        query = Database_Query_To_ExecuteSQL("SELECT * FROM TIMESHEET WHERE
                                  TIMESHEET.DATEDEBUT  >= '" & GetLastImportDate(surveillancePath) & "' ")
                    Else
                        query = Database_Query_To_ExecuteSQL(query)
                    End If


                    ' Fill opens the closed connection itself and closes it again; its return
                    ' value is the number of rows loaded.
                    Using adapter As New FirebirdSql.Data.FirebirdClient.FbDataAdapter(query, connection)
                        Dim panneau = adapter.Fill(timesheetTable)
                    End Using
                End Using

                If Not timesheetTable Is Nothing Then

                    If timesheetTable.Rows.Count > 0 Then

                        ' The table is renamed to match the SQLite target before the exporter is
                        ' built from it.
                        timesheetTable.TableName = "SURVEILLANCE"
                        timesheetTable.AcceptChanges()

                        Dim exporter As New DataTableToSQLite.DataTableToSQLite(timesheetTable, "SURVEILLANCE", surveillancePath)
                        exporter.Start()

                        ' Blocks this method until the exporter reports IsFinished, calling
                        ' DoEvents on each pass so the form keeps handling window messages
                        ' meanwhile.
                        While Not exporter.IsFinished
                            pourcent = exporter.CurrentProgress
                            Application.DoEvents()
                        End While
                        exporter = Nothing
                        GC.Collect()

                    End If


                End If

                Dim te As Boolean
                ' Runs on every pass that did not throw, including when zero rows were fetched and
                ' nothing was exported.
                te = RebuildIndexes(surveillancePath)

                Return True
            Catch ex As Exception
                ' Any failure in connecting, querying or exporting ends here, with the version
                ' setting as the box title.
                MsgBox(ex.Message, vbInformation, My.Settings.NORMENIA_Version)
                Return False
            Finally

                timesheetTable = Nothing
                GC.Collect()
            End Try

        Else

            ' UseFrench only chooses the message language; both branches return False.
            If My.Settings.UseFrench Then
                Dim msg = MsgBox("Le chemin suivant est inabble donc la synhcronisation de la surveillance avec waratah n'est pas possible:ré " & My.Settings.WaratahDbase, vbInformation, My.Settings.NORMENIA_Version)

            Else
                MsgBox("The following path is not reachable that is why synchronisation surveillance with waratah is not possible: " & My.Settings.WaratahDbase, vbInformation, My.Settings.NORMENIA_Version)

            End If
            Return False
        End If

    End Function
    'La fonction suivante sauvegarde les données de surveillances regroupées par datedebut et agence 

    Private Function ExecuteStatisticsUpdate(ByVal dataToSync As String, ByVal projectSessionId As String, ByVal databasePath As String) As Boolean
        ' Empties SURVEILLANCE_BAK, then refills it with one row per DATE_DEBUT and agency,
        ' summing HA_SARCLE over SURVEILLANCE rows that match dataToSync and projectSessionId. For
        ' example, two rows sharing a DATE_DEBUT and agency with 1.5 and 2.0 become one row with
        ' 3.5. The DELETE sits outside the Try, so an exception from it reaches the caller.
        Dim sql As String = "DELETE FROM SURVEILLANCE_BAK"
        Dim executed As Boolean
        executed = ExecuteSqlOnDatabase(sql, databasePath)

        sql = "INSERT INTO SURVEILLANCE_BAK "
        sql &= "SELECT "
        sql &= "SURVEILLANCE.DATE_DEBUT as DATE_DEBUT,  "
        sql &= "SURVEILLANCE.DATE_FIN as DATE_FIN, "
        sql &= "PROJET.NOM_AGENCE as NOM_AGENCE, "
        sql &= "SUM(SURVEILLANCE.HA_SARCLE) as HA_SARCLE "
        sql &= " FROM SURVEILLANCE"
        sql &= " INNER JOIN PROJET ON (SURVEILLANCE.ID_PROJET_SESSION = PROJET.ID_PROJET)"
        ' Both arguments are placed into the statement as quoted text literals.
        sql &= " WHERE " & "data_to_sync" & "='" & dataToSync & "' AND " & "ID_PROJET_SESSION='" & projectSessionId & "' "

        sql &= "GROUP BY "
        sql &= "SURVEILLANCE.DATE_DEBUT, "
        sql &= "PROJET.NOM_AGENCE"
        sql &= " ORDER BY "
        sql &= "max(SURVEILLANCE.DATE_DEBUT)"

        Try
            ExecuteSqlOnDatabase(sql, databasePath)
            ' Runs only if the INSERT did not throw; an exception from either call is shown in an
            ' OK-only box and goes no further.
            ApplySchemaUpdates()

        Catch ex As Exception
            Dim result = MsgBox(ex.Message, MsgBoxStyle.OkOnly)

        End Try
    End Function

    ''' <summary>
    ''' Clears SURVEILLANCE_BAK and builds a wider grouping that adds rotation and equipment, taking
    ''' the agency name from PROJET.DESCRIPTION_PROJET.
    ''' </summary>
    Private Function BuildStatisticsUpdateScript(ByVal dataToSync As String, ByVal projectSessionId As String, ByVal databasePath As String) As Boolean

        Dim sql As String = "DELETE FROM SURVEILLANCE_BAK"
        Dim executed As Boolean
        executed = ExecuteSqlOnDatabase(sql, databasePath)

        sql = "INSERT INTO SURVEILLANCE_BAK "
        sql &= "SELECT "
        sql &= "SURVEILLANCE.DATE_DEBUT as DATE_DEBUT,  "
        sql &= "SURVEILLANCE.DATE_FIN as DATE_FIN, "
        sql &= "PROJET.DESCRIPTION_PROJET as NOM_AGENCE, "
        sql &= "SUM(SURVEILLANCE.HA_SARCLE) as HA_SARCLE,"
        sql &= "ROTATION.ID_ROTATION as ID_ROTATION,"
        sql &= "TIMESHEET.ID_EQUIPEMENT as ID_EQUIPEMENT,"
        sql &= " FROM SURVEILLANCE "
        sql &= " INNER JOIN PROJET ON (SURVEILLANCE.ID_PROJET_SESSION = PROJET.ID_PROJET)"
        ' Inner joins through TIMESHEET to ROTATION, so SURVEILLANCE rows without a matching
        ' timesheet or rotation drop out of the grouping.
        sql &= " INNER JOIN TIMESHEET ON (SURVEILLANCE.TIMESHEET_ID = TIMESHEET.ROWID_TIMESHEET)"
        sql &= " INNER JOIN ROTATION ON (TIMESHEET.ID_ROTATION = ROTATION.ID_ROTATION)"
        sql &= " WHERE " & "SURVEILLANCE.DATA_TO_SYNC" & "='" & dataToSync & "' AND " & "ID_PROJET_SESSION='" & projectSessionId & "' "


        sql &= "GROUP BY "
        sql &= "SURVEILLANCE.DATE_DEBUT, "
        sql &= "PROJET.NOM_AGENCE, "
        sql &= "ROTATION.ID_ROTATION, "
        sql &= "PROJET.DESCRIPTION_PROJET,"
        sql &= "TIMESHEET.ID_EQUIPEMENT "
        sql &= "ORDER BY "
        sql &= "max(SURVEILLANCE.DATE_DEBUT)"


    End Function

    ''' <summary>
    ''' If DATESYNCRONIZE is empty or its max is NULL, the result is today at midnight. The
    ''' value is returned as a Date with no text conversion.
    ''' </summary>
    Private Function GetLastRecordedDate() As DateTime
        Dim query As String = "SELECT max(DATE_DEBUT) FROM DATESYNCRONIZE"
        Dim resultTable As New DataTable
        resultTable = GetDataTable(query)

        If resultTable.Rows.Count > 0 AndAlso Not IsDBNull(resultTable.Rows(0)(0)) Then

            Return resultTable.Rows(0)(0)

        Else

            Dim today As Date
            today = Now

            Return today.Date
        End If
    End Function


#Region "DATE_AND_PROD_STATS also syncronize heure"

    ''' <summary>
    ''' Sums billed hours from TIMESHEET between the two dates and takes the rotation and agency
    ''' from the first result row. It writes billed hours, hours elapsed since startDate, production
    ''' per billed hour and utilisation into summaryLabel. Exceptions are caught with no message, so
    ''' the label keeps its old text.
    ''' </summary>
    Private Function UpdateProgressDisplay(ByVal startDate As String, ByVal endDate As String, ByVal summaryLabel As Label, ByVal production As Double, ByVal progressBar As ProgressBar) As Boolean

        Dim query = ("SELECT SUM(heure_a_facturer) as HEURE_A_FACTURER,ROTATION.ID_ROTATION,PROJET.NOM_AGENCE as AGENCE FROM TIMESHEET ")
        query &= ("INNER JOIN PROJET ON(TIMESHEET.ID_EQUIPEMENT=PROJET.ID_PROJET) ")
        query &= ("INNER JOIN ROTATION ON (TIMESHEET.ID_ROTATION= ROTATION.ID_ROTATION) ")
        ' BETWEEN includes both bounds, and the dates are inserted as text exactly as passed in.
        query &= ("WHERE  TIMESHEET.DATEDEBUT  BETWEEN '" & startDate & "' and '" & endDate & "'")

        Dim de_timesheet As New DataTable

        Try

            de_timesheet = GetDataTable(query)

            If de_timesheet.Rows.Count > 0 Then
                ' Select Case True runs the first Case whose expression is True: a non-null sum
                ' builds the summary, and anything else shows the message and clears the label.
                Select Case True

                    Case Not IsDBNull(de_timesheet.Rows(0)("HEURE_A_FACTURER"))
                        Dim billedHours As Double
                        Dim rotationId As String
                        Dim agency As String
                        billedHours = de_timesheet.Rows(0)("HEURE_A_FACTURER")
                        rotationId = de_timesheet.Rows(0)("ID_ROTATION").ToString
                        agency = de_timesheet.Rows(0)("AGENCE").ToString
                        Dim elapsedHours As Double
                        Dim productivity As Double
                        productivity = 0.0
                        ' The string arguments are converted to Date with the current culture;
                        ' text that cannot be parsed throws and lands in the silent Catch.
                        Dim d1 As Date = startDate
                        Dim d2 As Date = endDate
                        Dim d4 As Date
                        d4 = GetLastUpdateDate(progressBar)

                        ' Caps the end of the elapsed span at endDate. With start 01/03 00:00, end
                        ' 02/03 00:00 and a last update on 03/03, d4 becomes 02/03 and elapsed is
                        ' 24 hours.
                        If d4 > d2 Then
                            d4 = d2
                        End If

                        elapsedHours = Math.Round(d4.Subtract(d1).TotalHours, 2)

                        If billedHours > 0.0 AndAlso production > 0.0 Then

                            ' Output per billed hour, left at 0 unless both values are positive;
                            ' production 120 over 8 billed hours gives 15.
                            productivity = Math.Round((production) / billedHours, 2)
                        End If

                        ' Utilisation is billed hours over elapsed hours, rounded to two places
                        ' and then multiplied by 100; 12 billed over 24 elapsed gives 0.5 and
                        ' prints 50 %.
                        summaryLabel.Text = "FACTURE A CE JOUR : " & billedHours.ToString() & " ROTATION: " & rotationId & " AGENCE: " & agency & " HEURE(S) DEPUIS LE DEMARRAGE: " & elapsedHours.ToString() & " RDMT (HEURE) : " & productivity.ToString() & " UTILISATION: " & ((Math.Round((billedHours / elapsedHours), 2) * 100)).ToString & " %"


                    Case Else
                        If My.Settings.UseFrench Then
                            MsgBox("Aucune rotation n'a été faite pour cette période", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)


                        Else
                            Dim a1 = MsgBox("No rotation have been done for that period", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

                        End If
                        summaryLabel.Text = ""
                End Select


            End If

        Catch ex As Exception

        Finally
            de_timesheet = Nothing
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Runs the same range query but returns the summary as a string. Elapsed hours run from
    ''' startDate to GetLastRecordedDate, with no cap at endDate. When the sum is null or no row
    ''' comes back, nothing is returned, so callers get Nothing.
    ''' </summary>
    Private Function BuildProgressSummary(ByVal startDate As String, ByVal endDate As String, ByVal production As Double) As String

        Dim query = ("SELECT SUM(heure_a_facturer) as HEURE_A_FACTURER,ROTATION.ID_ROTATION,PROJET.NOM_AGENCE as AGENCE FROM TIMESHEET ")
        query &= ("INNER JOIN PROJET ON(TIMESHEET.ID_EQUIPEMENT=PROJET.ID_PROJET) ")
        query &= ("INNER JOIN ROTATION ON (TIMESHEET.ID_ROTATION= ROTATION.ID_ROTATION) ")
        query &= ("WHERE  TIMESHEET.DATEDEBUT  BETWEEN '" & startDate & "' and '" & endDate & "'")

        Dim de_timesheet As New DataTable

        de_timesheet = GetDataTable(query)

        If de_timesheet.Rows.Count > 0 Then
            Select Case True

                Case Not IsDBNull(de_timesheet.Rows(0)(0))
                    Dim billedHours As Double
                    billedHours = de_timesheet.Rows(0)(0)
                    Dim elapsedHours As Double
                    Dim productivity As Double
                    productivity = 0.0
                    Dim d1 As Date = startDate
                    ' The span ends at GetLastRecordedDate, which falls back to today at midnight
                    ' when DATESYNCRONIZE has no date.
                    elapsedHours = Math.Round(GetLastRecordedDate.Subtract(d1).TotalHours, 2)

                    If billedHours > 0.0 AndAlso production > 0.0 Then

                        productivity = Math.Round((production) / billedHours, 2)
                    End If

                    ' The output-per-hour figure comes right after the percent sign. With 12
                    ' billed hours, 24 elapsed hours and production 60, the text holds 50 %
                    ' followed by 5.
                    Return "FACTURE A CE JOUR : " & billedHours.ToString() & " UTILISATION: " & ((Math.Round((billedHours / elapsedHours), 2) * 100)).ToString & " %" & productivity.ToString() & " HEURES (STATS)"

                Case Else
                    If My.Settings.UseFrench Then
                        MsgBox("Aucune rotation n'a été faite pour cette période", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)


                    Else
                        MsgBox("No rotation have been done for that period", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

                    End If

            End Select


        End If
    End Function

#End Region

    ''' <summary>
    ''' Does nothing unless surveillance.sqlite already exists under PathProjet. The ElseIf chain
    ''' runs only the first enabled source in the order UseWaratha, UseLogMax, UseRenvalia, so only
    ''' one importer runs per call.
    ''' </summary>
    Friend Sub ImportProjectFiles()

        Dim lastDate As String

        Dim fp As String = Path.Combine(My.Settings.PathProjet, "surveillance.sqlite")
        If Not File.Exists(fp) Then

            Return

        End If


        lastDate = GetLastImportDate(fp)


        If My.Settings.UseWaratha Then

            ' A failed Waratah import leaves before the summary rebuild and before DateStatH is
            ' saved.
            If ImportWaratahTimesheet(lastDate) = False Then
                Return
            End If


        ElseIf My.Settings.UseLogMax Then
            ' Whichever LogMate importer CheckLogVersion selects, the method returns right after
            ' it, skipping the summary and DateStatH. If the LogMate file is missing, control
            ' falls through to the summary steps instead.
            If File.Exists(My.Settings.LogMateDbAse) Then
                If CheckLogVersion() Then
                    ' A new ProgressBar that is never placed on a form, used only to satisfy the
                    ' exporter's parameter.
                    Dim exportProgress As New ProgressBar
                    Dim exported = ExportLogToSqlite(lastDate, exportProgress)

                Else
                    Dim imported = ImportLogMateData(lastDate, New ProgressBar)

                End If
                Return

            End If
        ElseIf My.Settings.UseRenvalia Then
            If Directory.Exists(My.Settings.RenvaliaWorkDir) Then
                Dim workProgress As New ProgressBar
                Dim workImported = ImportWorkFiles(workProgress, False)
            Else
                ' A missing Renvalia work folder stops the method before any summary.
                Return
            End If


        End If

        ' Reached after a Waratah or Renvalia import, when the LogMate file is missing, or when no
        ' source flag is set.
        ApplySchemaChanges(fp)
        ' The cut-off date is passed as dataToSync, and the current time formatted
        ' dd/MM/yyyy_HHmmss as projectSessionId.
        Dim statisticsUpdated As Boolean = ExecuteStatisticsUpdate(lastDate, Now.ToString("dd/MM/yyyy_HHmmss"), fp)

        ' CDate parses the cut-off text with the current culture, so DateStatH holds the cut-off
        ' used for this run, not the time of the import.
        My.Settings.DateStatH = CDate(lastDate)
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Follows the same source selection and early returns as ImportProjectFiles, but reports on
    ''' the caller's progressBar. Waratah goes through ImportWaratahDatabase, a current LogMate
    ''' version goes through RunDatabaseUpdate, and Renvalia uses the two-argument
    ''' ImportProjectFiles overload.
    ''' </summary>
    Friend Sub ImportProjectFilesWithProgress(ByVal summaryName As String, ByVal progressBar As ProgressBar)

        Dim lastDate As String


        Dim fp As String = Path.Combine(My.Settings.PathProjet, "surveillance.sqlite")
        If Not File.Exists(fp) Then

            Return

        End If


        lastDate = GetLastImportDate(fp)


        If My.Settings.UseWaratha Then

            If ImportWaratahDatabase(lastDate) = False Then
                Return
            End If


        ElseIf My.Settings.UseLogMax Then
            If File.Exists(My.Settings.LogMateDbAse) Then
                If CheckLogVersion() Then
                    Dim updated = RunDatabaseUpdate(lastDate, progressBar)

                Else
                    Dim imported = ImportLogMateData(lastDate, progressBar)

                End If
                Return

            End If
        ElseIf My.Settings.UseRenvalia Then
            If Directory.Exists(My.Settings.RenvaliaWorkDir) Then

                ImportProjectFiles(progressBar, False)
            Else
                Return
            End If


        End If

        Dim schemaUpgraded As Boolean = UpgradeDatabaseSchema(fp)
        ' The summary is built under summaryName with the caller's progress bar; DateStatH is
        ' saved whatever these two calls return.
        Dim summaryCreated As Boolean = CreateSummaryTable(lastDate, Now.ToString("dd/MM/yyyy_HHmmss"), summaryName, fp, progressBar)

        My.Settings.DateStatH = CDate(lastDate)
        My.Settings.Save()

    End Sub

End Module

End Namespace
