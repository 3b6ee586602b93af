' Keeps the project's local database schema current, runs an external console tool while a
' progress bar animates, and builds statistics for a date range. ApplySchemaUpdates adds a column
' only when ColumnExists reports it missing. It then runs a multi-part statement and chains to
' ApplyIndexUpdates, and each step builds its SQL from resource-string fragments and runs it on
' the database file under the project path. FillStatGrid and BuildStatSummary both check
' ValidateDateRange first, then query records, read an area column and save the start date to
' settings. BuildSelectQuery assembles a fixed query with an optional filter.
Imports System.Data.SQLite, System.Math, System.Globalization
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading

Namespace Support
Partial Module ApplicationUpdater
    Private Function ApplySchemaUpdates() As Boolean
        ' The database file is the project folder joined with a resource-named file name;
        ' ApplyIndexUpdates and BuildStatSummary derive the same path the same way.
        Dim dbPath As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        ' ColumnExists takes the column name first and the table name second, so fragment 114774
        ' names the column and 80055 the table.
        If Not ColumnExists(ResourceStrings.GetString(114774), ResourceStrings.GetString(80055)) Then
            ' Each batch here opens with fragment 68727 and closes with 97271, with its own
            ' statements in between.
            Dim sql As String = ResourceStrings.GetString(68727)
            sql &= ResourceStrings.GetString(114787)
            sql &= ResourceStrings.GetString(97271)
            Dim abCol As Boolean = ExecuteSqlOnDatabase(sql, dbPath)
        End If

        ' Unlike the column step, this batch is not guarded by any check and runs on every call.
        Dim sqlCreate As String = ResourceStrings.GetString(68727)
        sqlCreate &= ResourceStrings.GetString(114876)
        sqlCreate &= ResourceStrings.GetString(114993)
        sqlCreate &= ResourceStrings.GetString(115141)
        sqlCreate &= ResourceStrings.GetString(115291)
        sqlCreate &= ResourceStrings.GetString(115443)
        sqlCreate &= ResourceStrings.GetString(115595)
        sqlCreate &= ResourceStrings.GetString(115747)
        sqlCreate &= ResourceStrings.GetString(115899)
        sqlCreate &= ResourceStrings.GetString(116022)
        sqlCreate &= ResourceStrings.GetString(97271)

        Dim executed = ExecuteSqlOnDatabase(sqlCreate, dbPath)
        ' The index batch always runs after the table batch, and the method returns True whatever
        ' either execution reports.
        Dim aad As Boolean = ApplyIndexUpdates()
        Return True
    End Function

    Private Function ApplyIndexUpdates() As Boolean
        Dim dbPath As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))

        Dim sql As String = ResourceStrings.GetString(68727)
        sql &= ResourceStrings.GetString(116202)
        sql &= ResourceStrings.GetString(116259)
        sql &= ResourceStrings.GetString(116499)
        sql &= ResourceStrings.GetString(116564)
        sql &= ResourceStrings.GetString(116637)
        sql &= ResourceStrings.GetString(116720)
        sql &= ResourceStrings.GetString(117012)
        sql &= ResourceStrings.GetString(117206)
        ' Fragment 116202 appears both first and last in this batch.
        sql &= ResourceStrings.GetString(116202)
        sql &= ResourceStrings.GetString(97271)
        Dim executed = ExecuteSqlOnDatabase(sql, dbPath)
        Return True
    End Function

    ''' <summary>
    ''' The check reads the returned DataTable's column schema, not its rows, so a table with no
    ''' rows still reports its columns; IndexOf gives -1 when the name is absent.
    ''' </summary>
    Private Function ColumnExists(ByVal columnName As String, ByVal tableName As String)
        Dim query As String = ResourceStrings.GetString(117400) & tableName & ResourceStrings.GetString(117431)
        Dim dtUD As New DataTable
        dtUD = GetDataTable(query)
        If dtUD.Columns.IndexOf(columnName) > -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A non-empty whereClause is preceded by fragment 103897, and closing fragment 103912 is
    ''' always appended. With an empty whereClause the result is fragments 117450 through 118189
    ''' followed directly by 103912.
    ''' </summary>
    Private Function BuildSelectQuery(ByVal whereClause As String) As String
        Dim query = ""
        query = query & ResourceStrings.GetString(117450)
        query = query & ResourceStrings.GetString(117660)
        query = query & ResourceStrings.GetString(117934)
        query = query & ResourceStrings.GetString(102517)
        query = query & ResourceStrings.GetString(102713)
        query = query & ResourceStrings.GetString(118090)
        query = query & ResourceStrings.GetString(102943)
        query = query & ResourceStrings.GetString(103052)
        query = query & ResourceStrings.GetString(103192)
        query = query & ResourceStrings.GetString(103324)
        query = query & ResourceStrings.GetString(103466)
        query = query & ResourceStrings.GetString(103628)
        query = query & ResourceStrings.GetString(118189)
        If whereClause <> "" Then
            query = query & ResourceStrings.GetString(103897) & whereClause
        End If
        query = query & ResourceStrings.GetString(103912)
        Return query
    End Function
    Friend Function RunExternalUtility(ByRef progressBar As ProgressBar) As Boolean
        Dim dirBase As String = IO.Path.GetDirectoryName(SettingsModule.Settings.WaratahDbase)
        Dim execName As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
        Dim nomBase As String = ResourceStrings.GetString(35212)
        Dim dirTemp As String = SettingsModule.Settings.PathProjet
        ' IsPortableMode picks which of two subfolders under the executable's directory contains
        ' the tool.
        Dim wow64 As Boolean = IsPortableMode
        Dim app = New Process
        Try
            If wow64 Then
                execName = IO.Path.Combine(execName, ResourceStrings.GetString(118302))
            Else
                execName = IO.Path.Combine(execName, ResourceStrings.GetString(118317))
            End If
            execName = IO.Path.Combine(execName, ResourceStrings.GetString(118332))
            ' The arguments are the folder of the configured database, the project path and a
            ' fixed base name, joined by separator fragments. Redirecting standard output requires
            ' UseShellExecute to be False.
            Dim startInfo = New ProcessStartInfo(execName) With {.FileName = execName, .Arguments = ResourceStrings.GetString(71476) & dirBase & ResourceStrings.GetString(118357) & dirTemp & ResourceStrings.GetString(118364) & nomBase, .Verb = ResourceStrings.GetString(33433), .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
            app.StartInfo = startInfo
            Dim processStarted As Boolean = app.Start()
            ' Asynchronous reading keeps the child's output pipe drained so it cannot stall on a
            ' full buffer.
            app.BeginOutputReadLine()
            progressBar.Visible = True
            ' The bar shows activity, not real progress: it steps once per 100 ms and wraps from
            ' 199 back to 0, so one sweep takes 200 × 100 ms = 20 seconds.
            progressBar.Maximum = 200
            Dim incr As Int32 = 0
            progressBar.Value = incr
            Do While Not app.HasExited
                Thread.Sleep(100)
                incr += 1
                If incr > 199 Then
                    incr = 0
                End If
                progressBar.Value = incr
                ' The wait loop runs on the UI thread, so DoEvents is what keeps the form
                ' repainting and responsive until the process exits.
                Application.DoEvents()
            Loop

            If SettingsModule.Settings.UseFrench Then
                MsgBox(ResourceStrings.GetString(81080), vbOKOnly)
            Else
                MsgBox(ResourceStrings.GetString(81097), vbOKOnly)
            End If


        Catch ex As Exception
            Dim aa = MsgBox(ex.Message)
            Return False
        Finally
            ' The bar is hidden and the process disposed on both the success and the exception
            ' path. A failure in Start reaches the Catch block, which shows the message and
            ' returns False.
            progressBar.Visible = False
            app.Dispose()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Both strings are converted to Date with the current culture. The range is rejected only when
    ''' the difference, rounded to two decimals of an hour, is negative. An end time 10 seconds
    ''' before the start gives about -0.003 hours, which rounds to 0 and passes. A string that
    ''' cannot be converted throws, and the Catch block accepts the range.
    ''' </summary>
    Private Function ValidateDateRange(ByVal startDate As String, ByVal endDate As String) As Boolean
        Try
            Dim startDateValue As Date = startDate
            Dim endDateValue As Date = endDate
            Dim hours As Double = Math.Round(endDateValue.Subtract(startDateValue).TotalHours, 2)
            If hours < 0.0 Then
                If SettingsModule.Settings.UseFrench Then
                    Dim aaa = MsgBox(ResourceStrings.GetString(118369), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim aaa = MsgBox(ResourceStrings.GetString(118488), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If

                Return False
            End If
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' The detailed flag chooses between QueryLogRecords and QueryFilteredRecords; either table is
    ''' bound to the grid and also summed for the area total.
    ''' </summary>
    Friend Function FillStatGrid(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal startDate As String, ByVal endDate As String, ByVal detailed As Boolean, ByRef statusLabel As Label, ByVal progress As ProgressBar) As Boolean
        Dim result As Boolean
        Dim dt As DataTable
        If Not ValidateDateRange(startDate, endDate) Then
            Return False
        End If
        Try
            If detailed Then
                dt = QueryLogRecords(startDate, endDate, "", progress)
                grid.DataSource = dt
            Else
                dt = QueryFilteredRecords(startDate, endDate, "", progress)
                grid.DataSource = dt
            End If
            grid.AutoSizeCols()
            Dim totalArea As Double = 0
            For Each row As DataRow In dt.Rows
                If Not IsDBNull(row(ResourceStrings.GetString(112720))) Then
                    ' DBNull cells are skipped; other values are late-bound and converted to
                    ' Double when added.
                    totalArea += row(ResourceStrings.GetString(112720))
                End If
            Next
            ' The start date is saved even when the query returns no rows.
            SettingsModule.Settings.DateStatH = startDate
            SettingsModule.Settings.Save()

            ' Rows.Count includes the grid's fixed header row, so a count above 1 means at least
            ' one data row.
            If grid.Rows.Count > 1 Then
                result = True
                Dim displayed As Boolean = UpdateProgressDisplay(startDate, endDate, statusLabel, totalArea, progress)
            Else
                If SettingsModule.Settings.UseFrench Then
                    MsgBox(ResourceStrings.GetString(111882), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox(ResourceStrings.GetString(81127), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If
        Catch ex As Exception
            ' On an exception, result keeps its default False.
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when the date range is rejected. Otherwise it imports from the configured
    ''' source, with UseWaratha checked before UseLogMax, and then refreshes the statistics before
    ''' querying.
    ''' </summary>
    Friend Function BuildStatSummary(ByVal startDate As String, ByVal endDate As String) As String
        If Not ValidateDateRange(startDate, endDate) Then
            Return Nothing
        End If
        Dim Res As String = ""
        Dim dt As DataTable
        Dim TotalSubArea As Double = 0
        If SettingsModule.Settings.UseWaratha Then
            ImportWaratahTimesheet(startDate)
        ElseIf SettingsModule.Settings.UseLogMax Then
            ' A new, unplaced ProgressBar gives the import a bar to update without showing
            ' anything on a form.
            ImportLogMateData(startDate, New ProgressBar)
        End If

        Dim dirTemp As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        Dim abres As Boolean = ExecuteStatisticsUpdate(startDate, endDate, dirTemp)
        Try

            dt = QueryFilteredRecords(startDate, endDate, "", New ProgressBar)

            Dim sqlUpdate As String = ResourceStrings.GetString(106642)
            sqlUpdate &= ResourceStrings.GetString(105859)
            sqlUpdate &= ResourceStrings.GetString(118581)
            ' Values are read only when exactly one summary row comes back; with zero or several
            ' rows TotalSubArea stays 0.
            If dt.Rows.Count = 1 Then
                Dim drDate As DataRow = dt.Rows(0)
                Res = ResourceStrings.GetString(118749) & drDate(ResourceStrings.GetString(118758)).ToString & ResourceStrings.GetString(118763) & drDate(ResourceStrings.GetString(112720)).ToString & ResourceStrings.GetString(118776) & drDate(ResourceStrings.GetString(83299)).ToString
                Res &= ResourceStrings.GetString(118791) & drDate(ResourceStrings.GetString(118816)).ToString
                If Not IsDBNull(drDate(ResourceStrings.GetString(112720))) Then TotalSubArea = drDate(ResourceStrings.GetString(112720))
            End If
            SettingsModule.Settings.DateStatH = startDate
            SettingsModule.Settings.Save()
            Dim BxPrOR As String = BuildProgressSummary(startDate, endDate, TotalSubArea)
            Res &= ResourceStrings.GetString(11477) & BxPrOR

            ' Assigning to the function name sets the return value, so the caller receives only
            ' the progress summary text.
            BuildStatSummary = BxPrOR

            Exit Function
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            ' No return value has been assigned on this path, so the function returns Nothing
            ' after showing the message.
            Exit Function
        End Try
    End Function
End Module
End Namespace
