' Imports data files found under a work directory into the project SQLite database, and reads
' query results from that database back into a grid. ImportProjectFiles gets a cutoff date from
' GetLastImportDate and enumerates matching files, keeping those written after the cutoff. It has
' each one converted by ProcessRearFile, merges the returned files into one temporary file, loads
' that as a table and writes it into the database, then runs the schema steps that end with
' UpgradeDatabaseSchema. ImportLogMateData copies rows from a second SQLite database and then
' calls WriteSyncTimestamp. Long database operations return a result object that the caller polls
' while pumping Windows messages and driving one shared ProgressBar.
Imports System.IO
Imports VALVOBEX
Imports GSF.SQLiteEditor
Imports CodeProject
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Spire.Pdf.Graphics
Imports Spire.Pdf

Namespace Support
Partial Module ApplicationUpdater


    ''' <summary>
    ''' Returns a name relative to StartPath, not a full path. If SubDir &amp; stExt is not an
    ''' existing file there, it is returned as is. Otherwise the string 33592 is appended to SubDir,
    ''' and then a counter starting at 1 is appended until Dir finds no match. For example, with
    ''' "Temp" and ".txt" and Temp.txt present, it tries Temp + 33592 + "1.txt", then "2.txt", and
    ''' so on. SubDir is ByRef, so the caller's variable keeps the appended text.
    ''' </summary>
    Private Function NextAvailableFileName(ByRef StartPath As String, Optional ByRef SubDir As String = "Temp", Optional ByRef stExt As String = "") As String
        Dim X As Integer
        Dim FoundIt As Boolean = False
        ' Set to 1, and increment it until the file is not found.
        X = 1
        Dim TestPath As String
        Dim BasePath As String = StartPath

        ' A trailing 19239 string is removed so that joining with it below does not double it.
        If Right(StartPath, 1) = ResourceStrings.GetString(19239) Then
            BasePath = Left(StartPath, Len(StartPath) - 1)
        End If

        ' File.Exists is false for a directory, so a directory with this name counts as free here,
        ' while the counted names below are checked with Dir.
        If Not System.IO.File.Exists(BasePath & ResourceStrings.GetString(19239) & SubDir & stExt) Then
            Return SubDir & stExt
        End If

        SubDir = SubDir & ResourceStrings.GetString(33592)

        ' Keep searching until it is not found.
        Do Until FoundIt
            ' Get the path to test.
            TestPath = SubDir & Right(Str(X), Len(Str(X)) - 1) & stExt
            ' TestPath drops the leading space that Str gives a non-negative number, so X = 12
            ' yields "12". An empty Dir result means nothing matches, so that name is returned.
            If Dir(BasePath & ResourceStrings.GetString(19239) & TestPath) = "" Then
                Return TestPath
            End If
            ' Try the next one.
            X = X + 1
        Loop
        ' The loop only ends through Return, so this line is reached only if that changes.
        Return ""

    End Function

#Region "RenvaliaBasicFunctions"

    ''' <summary>
    ''' Returns False without touching the database when the work directory is missing or no file is
    ''' newer than the cutoff. MarkestoHarvLoad only decides whether the user is told why. Returns
    ''' True only after the data update and all three schema steps have run.
    ''' </summary>
    Private Function ImportProjectFiles(SFMain0800 As ProgressBar, MarkestoHarvLoad As Boolean) As Boolean
        Dim PathOnDiskCode As String
        PathOnDiskCode = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))

        'GET LAST MODIFICATION DATE WRITTEN IN DATABASE
        Dim LastImportDate As Date
        Dim LastImportDate_Ch As String = ""

        ' The cutoff reaches well before the last import. If it was 10 days ago, NbDayHarvAdd is
        ' 10, and the cutoff is 40 days before it, about 50 days before now. DateTime.Parse throws
        ' on a string it cannot read, and nothing here catches it.
        If System.IO.File.Exists(PathOnDiskCode) = True Then
            LastImportDate_Ch = GetLastImportDate(PathOnDiskCode)
            LastImportDate = DateTime.Parse(LastImportDate_Ch)
            Dim NbDayHarvAdd As Integer = (Now.Subtract(LastImportDate)).Days
            LastImportDate = LastImportDate.AddDays(-(NbDayHarvAdd + 30))
        Else
            ' With no project database yet, the cutoff is about 7000 days back, so nearly every
            ' file is taken.
            LastImportDate = Now.AddDays(-7000)
        End If

        If System.IO.Directory.Exists(SettingsModule.Settings.RenvaliaWorkDir) = False Then
            If MarkestoHarvLoad = True Then
                If SettingsModule.Settings.UseFrench = True Then
                    Dim Result As MsgBoxResult
                    Result = MsgBox(ResourceStrings.GetString(80750), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox(ResourceStrings.GetString(80819), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If

            End If

            ImportProjectFiles = False
            Exit Function


        End If
        Dim RenvaliaFilesTXT As IEnumerable(Of FileData) = Nothing

        ' Get all matching files and extract content.
        Dim PontAddCount As New ArrayList

        ' Searches every subdirectory with pattern 80872; the two callbacks are passed to the
        ' enumerator as given.
        RenvaliaFilesTXT = FastDirectoryEnumerator.GetFiles((SettingsModule.Settings.RenvaliaWorkDir + ResourceStrings.GetString(19239)), ResourceStrings.GetString(80872), IO.SearchOption.AllDirectories, AddressOf PumpMessages, AddressOf LogFileProcessed)

        SFMain0800.Value = 0
        ' The extra 5 leaves headroom above the file count; the guard in the loop keeps Value from
        ' passing Maximum.
        SFMain0800.Maximum = RenvaliaFilesTXT.Count() + 5
        SFMain0800.Visible = True


        Dim FileNameEMPFieldDBF As String = ""
        For Each PonseFileTxT As FileData In RenvaliaFilesTXT

            If PonseFileTxT.LastWriteTime > LastImportDate Then
                ' ProcessRearFile's return value is later read with ReadAllText and deleted, so
                ' each result must be the path of a readable file. The index returned by Add is
                ' not used.
                Dim iii = PontAddCount.Add(ProcessRearFile(PonseFileTxT.Path))

                ' Each qualifying file's directory is checked for the companion file 81106. Only
                ' the last one found in enumeration order is kept and imported after the loop.
                Dim CurfileNameEMPField = Path.GetDirectoryName(PonseFileTxT.Path)
                CurfileNameEMPField = Path.Combine(CurfileNameEMPField, ResourceStrings.GetString(81106))
                If System.IO.File.Exists(CurfileNameEMPField) = True Then
                    FileNameEMPFieldDBF = CurfileNameEMPField

                End If

            End If

            If SFMain0800.Value < SFMain0800.Maximum Then
                SFMain0800.Value += 1
                ' DoEvents keeps the window repainting during a long enumeration.
                Application.DoEvents()
            End If
        Next
        ' Skipped when no companion file was found.
        If System.IO.File.Exists(FileNameEMPFieldDBF) = True Then
            ImportFileRecords(FileNameEMPFieldDBF)
        End If

        ' An empty list means no file was newer than the cutoff.
        If PontAddCount.Count = 0 Then
            If MarkestoHarvLoad = True Then
                If SettingsModule.Settings.UseFrench = True Then
                    Dim Result As MsgBoxResult
                    Result = MsgBox(ResourceStrings.GetString(80895), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim Result As MsgBoxResult
                    Result = MsgBox(ResourceStrings.GetString(81127), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If
            ImportProjectFiles = False
            Exit Function
        End If
        '#######################################################################
        '# txtContent temp file is created in the temp directory
        '# merge all PontAddCount into txtContent.
        '#######################################################################
        Dim txtContent As String = System.IO.Path.GetTempFileName()
        ' GetTempFileName creates the file. It is deleted so the first AppendAllText creates it
        ' again and the merge starts from nothing.
        If (System.IO.File.Exists(txtContent)) Then
            System.IO.File.Delete(txtContent)
        End If

        ' Files are joined in the order ProcessRearFile produced them, read and written with the
        ' system default encoding.
        For i As Integer = 0 To PontAddCount.Count - 1
            ' Merge all PontAddCount into txtContent.
            System.IO.File.AppendAllText(txtContent, System.IO.File.ReadAllText(CStr(PontAddCount.Item(i))), System.Text.Encoding.Default)
        Next

        For i As Integer = 0 To PontAddCount.Count - 1
            ' Delete all PontAddCount.
            Try
                ' A failed delete is ignored, so one locked intermediate file does not stop the
                ' import.
                If System.IO.File.Exists(PontAddCount(i).ToString) = True Then System.IO.File.Delete(PontAddCount(i).ToString)
            Catch ex As Exception

            End Try


        Next
        ' Create a DataTable with this content
        Dim dtHarvContent As DataTable
        ' LastImportDate_Ch is still empty here when no project database existed before this
        ' import.
        dtHarvContent = LoadCsvTable(txtContent, True, SFMain0800, LastImportDate_Ch)

        SFMain0800.Refresh()
        SFMain0800.Value = 0
        SFMain0800.Maximum = 100
        SFMain0800.Visible = True
        ' Add the DataTable to the project database
        Dim stTableName As String
        stTableName = ResourceStrings.GetString(81059)
        ' The update returns at once with an OperationResult. The loop below polls it, copying
        ' CurrentProgress into the bar, until IsFinished.
        Dim UpdateOperationResultInSqLiteProc As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(PathOnDiskCode, dtHarvContent, stTableName, True, _
                                                                                                                                       ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
        Try
            While Not UpdateOperationResultInSqLiteProc.IsFinished

                Application.DoEvents()
                SFMain0800.Value = UpdateOperationResultInSqLiteProc.CurrentProgress
            End While

        Catch ex As Exception

            MsgBox(ex.Message)
            ' An exception while polling ends the import with False, before any schema step runs.
            Return False
        End Try
        ' These run only after the table update has finished.
        RunSchemaScript(PathOnDiskCode, SFMain0800)
        EnsureTable(PathOnDiskCode)
        UpgradeDatabaseSchema(PathOnDiskCode)
        ImportProjectFiles = True
    End Function

    ''' <summary>
    ''' Returns False when ValidateDateRange rejects the dates or any step throws. bGroupByDate
    ''' picks QueryLogRecords or QueryFilteredRecords, and the result is bound straight to the grid.
    ''' Column 112720 is summed for the status label.
    ''' </summary>
    Friend Function LoadGridFromQuery(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid, MonthStr As String, DateStatStr As String, DateEndStr As String, bGroupByDate As Boolean, ByRef lABEL23 As System.Windows.Forms.Label, ByRef SFMain0800 As ProgressBar) As Boolean
        Dim dtTreeMonthlyStats As DataTable = Nothing
        If ValidateDateRange(MonthStr, DateStatStr) = False Then Return False
        Try

            Dim PathOnDiskCode As String = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))

            ' The summary table is built before either query reads the database.
            CreateSummaryTable(MonthStr, DateStatStr, DateEndStr, PathOnDiskCode, SFMain0800)

            If bGroupByDate = True Then
                dtTreeMonthlyStats = QueryLogRecords(MonthStr, DateStatStr, DateEndStr, SFMain0800)
                grid.DataSource = dtTreeMonthlyStats
            Else
                dtTreeMonthlyStats = QueryFilteredRecords(MonthStr, DateStatStr, DateEndStr, SFMain0800)
                grid.DataSource = dtTreeMonthlyStats
            End If

            Dim cumTreeVol As Double = 0

            For Each rn As DataRow In dtTreeMonthlyStats.Rows
                If Not IsDBNull(rn(ResourceStrings.GetString(112720))) Then
                    ' The cell is an Object, so += converts it at run time. A non-numeric value
                    ' throws and is reported by the Catch below.
                    cumTreeVol += rn(ResourceStrings.GetString(112720))
                End If
            Next

            grid.AutoSizeCols()

            ' The grid always keeps its fixed header row, so more than one row means at least one
            ' data row came back.
            If grid.Rows.Count > 1 Then

                UpdateStatusLabel(MonthStr, DateStatStr, DateEndStr, lABEL23, cumTreeVol, SFMain0800)
            Else
                If SettingsModule.Settings.UseFrench Then
                    Dim Result As MsgBoxResult
                    Result = MsgBox(ResourceStrings.GetString(80895), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Else
                    Dim Result As MsgBoxResult
                    Result = MsgBox(ResourceStrings.GetString(81127), vbInformation, SettingsModule.Settings.NORMENIA_Version)
                End If
            End If

            LoadGridFromQuery = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Return False
        Finally
            ' Finally runs on both success and failure, dropping the table reference and forcing a
            ' collection.
            dtTreeMonthlyStats = Nothing
            GC.Collect()

        End Try
        ' This runs after the Try, so the month is saved only when loading the grid did not
        ' throw. CDate throws if MonthStr is not a date.
        SettingsModule.Settings.DateStatH = CDate(MonthStr)
        SettingsModule.Settings.Save()

    End Function

    ''' <summary>
    ''' Returns column 80467 of the first row from query 82317 when table 82402 exists and has rows.
    ''' Otherwise, or when that value is blank, it returns a date 1000 days before now formatted
    ''' with 82238. ImportProjectFiles passes the result to DateTime.Parse, so the stored value must
    ''' be parseable.
    ''' </summary>
    Private Function GetLastImportDate(dbPath As String) As String
        Dim stResult As String = ""
        Dim ConnectionString As String = ResourceStrings.GetString(14581) & dbPath
        Dim stQuery As String
        Dim dtResult As DataTable
        Dim dtDefault As DateTime

        If VALVOBEX.SQLiteEditor.TableExists(dbPath, ResourceStrings.GetString(82402), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) Then
            stQuery = ResourceStrings.GetString(82317)
            dtResult = VALVOBEX.SQLiteEditor.ExecuteQuery(dbPath, stQuery, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName, True)
            If dtResult.Rows.Count > 0 Then
                stResult = dtResult.Rows(0)(ResourceStrings.GetString(80467)).ToString()
            Else
                dtDefault = Now
                dtDefault = dtDefault.AddDays(-1000)
                stResult = dtDefault.ToString(ResourceStrings.GetString(82238))
            End If
        Else
            dtDefault = Now
            dtDefault = dtDefault.AddDays(-1000)
            stResult = dtDefault.ToString(ResourceStrings.GetString(82238))
        End If

        If stResult.Trim() = "" Then
            dtDefault = Now
            dtDefault = dtDefault.AddDays(-1000)
            stResult = dtDefault.ToString(ResourceStrings.GetString(82238))
        End If
        Return stResult
    End Function

    Friend Function UpgradeDatabaseSchema(dbPath As String) As Boolean
        Try
            Dim stSql As String = ""
            ' The add-column statement is included only when column 119068 is missing, so running
            ' this again does not repeat it.
            If Not VALVOBEX.SQLiteEditor.ColumnExistsInTable(dbPath, ResourceStrings.GetString(81059), ResourceStrings.GetString(119068), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) Then
                stSql = ResourceStrings.GetString(119083)
            End If
            stSql &= ResourceStrings.GetString(119184)
            stSql &= ResourceStrings.GetString(119608)
            ' All statements go to the database as one batch, and only when table 81059 exists.
            ' The function still returns True when it does not.
            If VALVOBEX.SQLiteEditor.TableExists(dbPath, ResourceStrings.GetString(81059), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) Then
                VALVOBEX.SQLiteEditor.ExecuteCommand(dbPath, stSql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works only when the LogMate database file exists. An empty or missing result returns False
    ''' without writing a timestamp. Finally resets the bar on every path inside the Try.
    ''' </summary>
    Private Function ImportLogMateData(MonthStr As String, SFMain0800 As ProgressBar) As Boolean
        Dim PathOnDiskCode As String
        Dim stQuery As String
        Dim dtLogMate As DataTable

        If System.IO.File.Exists(SettingsModule.Settings.LogMateDbAse) Then
            Try
                PathOnDiskCode = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
                stQuery = ResourceStrings.GetString(101634) & MonthStr & ResourceStrings.GetString(84258)
                If System.IO.File.Exists(PathOnDiskCode) Then
                    ' When the project database exists, the MonthStr query from the line above is
                    ' replaced by one built from the last import date. MonthStr is used only for a
                    ' new project.
                    stQuery = BuildSelectQuery(ResourceStrings.GetString(101634) & GetLastImportDate(PathOnDiskCode) & ResourceStrings.GetString(57362))
                Else
                    stQuery = BuildSelectQuery(stQuery)
                End If
                dtLogMate = New DataTable()
                ' Empty strings are passed as the two extra arguments that the project database
                ' calls give as 80070 and the config file name.
                dtLogMate = VALVOBEX.SQLiteEditor.ExecuteQuery(SettingsModule.Settings.LogMateDbAse, stQuery, "", "", True)
                If dtLogMate IsNot Nothing Then
                    If dtLogMate.Rows.Count > 0 Then
                        dtLogMate.TableName = ResourceStrings.GetString(40021)
                        dtLogMate.AcceptChanges()
                        SFMain0800.Value = 0
                        SFMain0800.Maximum = 100
                        SFMain0800.Visible = True
                        ' The fourth argument is False here, where ImportProjectFiles passes True;
                        ' progress is polled as there.
                        Dim UpdateResult As VALVOBEX.SQLiteEditor.OperationResult = VALVOBEX.SQLiteEditor.UpdateDatabaseTableWithDataTable(PathOnDiskCode, dtLogMate, ResourceStrings.GetString(82402), False, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
                        Try
                            While Not UpdateResult.IsFinished
                                Application.DoEvents()
                                SFMain0800.Value = UpdateResult.CurrentProgress
                            End While
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Return False
                        End Try
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
                ' The timestamp is written only after the transfer finished without an exception.
                WriteSyncTimestamp(PathOnDiskCode)
                Return True
            Catch ex As Exception
                Dim Result As MsgBoxResult
                Result = MsgBox(ex.Message, vbInformation, SettingsModule.Settings.NORMENIA_Version)
                Return False
            Finally
                SFMain0800.Value = 0
                SFMain0800.Maximum = 100
            End Try
        End If
        ' Reached only when the LogMate file is missing, since every path inside the If returns.
        If SettingsModule.Settings.UseFrench Then
            Dim Result As MsgBoxResult
            Result = MsgBox(ResourceStrings.GetString(101690) & SettingsModule.Settings.LogMateDbAse, vbInformation, SettingsModule.Settings.NORMENIA_Version)
        Else
            Dim Result As MsgBoxResult
            Result = MsgBox(ResourceStrings.GetString(119762) & SettingsModule.Settings.LogMateDbAse, vbInformation, SettingsModule.Settings.NORMENIA_Version)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs command 80247, then an insert that wraps the current time between 101788 and 78998. An
    ''' exception is shown and gives False.
    ''' </summary>
    Private Function WriteSyncTimestamp(dbPath As String) As Boolean
        Dim stSql As String = String.Format(ResourceStrings.GetString(80247))
        Dim ConnectionString As String = ResourceStrings.GetString(14581) & dbPath
        Try
            VALVOBEX.SQLiteEditor.ExecuteCommand(dbPath, stSql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
            Dim stInsert As String = ResourceStrings.GetString(101788)
            Dim stCommand As String
            Dim dtNow As DateTime = Now
            ' Stored in UTC, formatted with the same 82238 pattern that GetLastImportDate uses for
            ' its fallback date.
            dtNow = dtNow.ToUniversalTime()
            stCommand = stInsert & dtNow.ToString(ResourceStrings.GetString(82238)) & ResourceStrings.GetString(78998)
            VALVOBEX.SQLiteEditor.ExecuteCommand(dbPath, stCommand, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
            Return True
        Catch ex As Exception
            Dim Result As MsgBoxResult
            Result = MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the query once synchronously and again through ExecuteQueryBackground; the background
    ''' result replaces the first one. The bar shows Marquee because the background query reports no
    ''' progress.
    ''' </summary>
    Private Function QueryWithProgress(stQuery As String, SFMain0800 As ProgressBar) As DataTable
        Dim PathOnDiskCode As String = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        Dim dtResult As New DataTable()
        dtResult = VALVOBEX.SQLiteEditor.ExecuteQuery(PathOnDiskCode, stQuery, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName, True)
        SFMain0800.Value = 0
        SFMain0800.Style = ProgressBarStyle.Marquee
        Dim QueryResult As VALVOBEX.SQLiteEditor.QueryResult = VALVOBEX.SQLiteEditor.ExecuteQueryBackground(PathOnDiskCode, stQuery, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName, True)
        Try
            While Not QueryResult.IsFinished
                Application.DoEvents()
            End While
        Catch ex As Exception
            ' An exception while polling is shown, and the method still goes on to return
            ' QueryResult.DataTable.
            MsgBox(ex.Message)
        End Try
        dtResult = QueryResult.DataTable
        ' Restores the normal bar style that the import progress updates use.
        SFMain0800.Style = ProgressBarStyle.Blocks
        Return dtResult
    End Function
#End Region


End Module
End Namespace
