Imports System.IO
Imports VALVOBEX

Namespace Support
Partial Module ApplicationUpdater

    ''' <summary>
    ''' Runs one SQL batch on the SQLite file dbPath, opened as the other project database calls
    ''' open it. Returns False when it fails, True otherwise.
    ''' </summary>
    Private Function ExecuteSqlOnDatabase(ByVal sql As String, ByVal dbPath As String) As Boolean
        Try
            SQLiteEditor.ExecuteCommand(dbPath, sql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Result of a query on the project database (PathProjet, string 58466). This is
    ''' QueryWithProgress without the progress bar.
    ''' </summary>
    Private Function GetDataTable(ByVal query As String) As DataTable
        Dim dbPath As String = Path.Combine(SettingsModule.Settings.PathProjet, ResourceStrings.GetString(58466))
        Return SQLiteEditor.ExecuteQuery(dbPath, query, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName, True)
    End Function

    ''' <summary>
    ''' Every row and column of one table of the project database. The name is quoted, so a name
    ''' holding spaces or quotes still resolves.
    ''' </summary>
    Private Function GetTableData(ByVal tableName As String) As DataTable
        Return GetDataTable("SELECT * FROM """ & tableName.Replace("""", """""") & """")
    End Function

    ''' <summary>
    ''' Rebuilds every index of the SQLite file dbPath (REINDEX) after a bulk import. Returns False
    ''' when it fails.
    ''' </summary>
    Private Function RebuildIndexes(ByVal dbPath As String) As Boolean
        Return ExecuteSqlOnDatabase("REINDEX", dbPath)
    End Function

    ''' <summary>
    ''' The Firebird import queries (TIMESHEET and the measures) are built whole by their callers
    ''' and run as they are: the text is returned unchanged.
    ''' </summary>
    Private Function Database_Query_To_ExecuteSQL(ByVal query As String) As String
        Return query
    End Function

    ''' <summary>
    ''' True on a 64-bit Windows, where a 32-bit process runs under WOW64; the external conversion
    ''' utility is then taken from its 64-bit folder (RunExternalUtility).
    ''' </summary>
    Private Function IsPortableMode() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

End Module
End Namespace
