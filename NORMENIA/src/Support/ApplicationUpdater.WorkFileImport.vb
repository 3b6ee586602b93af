' Imports converted germination work files into the project's SQLite database. ImportWorkFiles
' finds recently written source files, converts each one with ProcessRearFile into a temporary
' text file, joins those outputs into one temporary file, and parses it with LoadCsvTable. The
' resulting table is streamed into the database by a background DataTableToSQLite worker, which is
' polled so the progress bar and UI stay live. ApplySchemaChanges and HasColumn adjust the
' database layout separately. The progress bar passed in is reused and reset by each stage, so its
' range changes several times in one import.
Imports Support.ResourceStrings
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports CodeProject
Namespace Support
Partial Module ApplicationUpdater

#Region "Import"

    Friend Function ImportWorkFiles(ByVal pb As ProgressBar, ByVal ShowResult As Boolean) As Boolean

        ' The database file may be absent on a first run; the date logic below handles that case.
        Dim strDBPath As String = IO.Path.Combine(SettingsModule.Settings.PathProjet, _
            GetString(58466)) 'Current Project Data Base
        Dim LastImportDate As DateTime 'Last importation date of a germination file (files which content the file path)

        Dim StrLastImportDate As String = "" 'Read the last importation date from the data base

        If File.Exists(strDBPath) Then
            StrLastImportDate = GetLastImportDate(strDBPath)
            If StrLastImportDate = "" Then
                LastImportDate = Now.AddDays(-7000)
            Else
                LastImportDate = DateTime.Parse(StrLastImportDate)
            End If
            ' The cutoff is pushed back by the time already elapsed plus 30 days. For example, a
            ' last import 10 days ago gives ElapsedDays 10 and a cutoff 10+10+30 = 50 days ago.
            ' With no stored date, the cutoff is 7000 days back, so in practice every file counts.
            Dim ElapsedDays As Integer = Now.Subtract(LastImportDate).Days
            LastImportDate = LastImportDate.AddDays(-ElapsedDays - 30)
        Else
            LastImportDate = Now.AddDays(-7000)
        End If

        If Not Directory.Exists(SettingsModule.Settings.RenvaliaWorkDir) Then
            If SettingsModule.Settings.UseFrench Then
                Dim Mg = MsgBox(GetString(80750), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                Dim Mg = MsgBox(GetString(80819), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End If

            ' False tells the caller nothing was imported.
            Return False
        End If

        Dim alGerm As New ArrayList 'Table of germination files path
        Dim GermFiles = FastDirectoryEnumerator.GetFiles(SettingsModule.Settings.RenvaliaWorkDir & GetString(19239), GetString(80872), SearchOption.AllDirectories, AddressOf PumpMessages, AddressOf LogFileProcessed)

        pb.Value = 0
        ' The bar gets five steps of slack, and the guard inside the loop keeps Value from passing
        ' Maximum.
        pb.Maximum = GermFiles.Count + 5
        pb.Visible = True

        For Each Germ In GermFiles
            If Germ.LastWriteTime > LastImportDate Then
                ' A conversion that fails yields "" and is skipped, so one bad file does not stop
                ' the rest.
                Dim PathOutput As String = ProcessRearFile(Germ.Path)
                If PathOutput <> "" Then
                    alGerm.Add(PathOutput)
                End If
            End If
            If pb.Value < pb.Maximum Then
                pb.Value += 1
                Application.DoEvents()
            End If
        Next

        ' Either nothing was newer than the cutoff or every conversion failed.
        If alGerm.Count = 0 Then
            If SettingsModule.Settings.UseFrench Then
                MsgBox(GetString(80895), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            Else
                MsgBox(GetString(81127), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
            End If

            Return False
        End If

        'Read germination files and append to database
        'Writ germination in a temporary file
        Dim tempoutputfile As String
        ' GetTempFileName creates an empty file. It is removed so that AppendAllText below starts
        ' a fresh file holding only the joined outputs.
        tempoutputfile = IO.Path.GetTempFileName

        If IO.File.Exists(tempoutputfile) Then
            IO.File.Delete(tempoutputfile)
        End If

        For i = 0 To alGerm.Count - 1
            ' Outputs are concatenated in enumeration order with the system default encoding.
            ' LoadCsvTable takes its column headers from the first line only.
            File.AppendAllText(tempoutputfile, File.ReadAllText(CStr(alGerm(i))), Encoding.Default)
        Next

        'Delete germination
        For i = 0 To alGerm.Count - 1
            ' The intermediate files are removed before parsing. Any deletion error is ignored, so
            ' a file can be left in the temp folder.
            Try
                If File.Exists(alGerm(i).ToString) Then
                    File.Delete(alGerm(i).ToString)
                End If
            Catch ex As Exception
            End Try
        Next

        'Read curve file
        Dim SuccesImport As Boolean = False
        ' Passing the last import date string lets LoadCsvTable filter rows by it. An empty string
        ' means no filter.
        Dim dtResultGerm As DataTable = LoadCsvTable(tempoutputfile, True, pb, StrLastImportDate)

        Try
            If File.Exists(tempoutputfile) Then File.Delete(tempoutputfile)
        Catch ex As Exception
        End Try

        ' LoadCsvTable returns Nothing after it has already shown its own error message.
        If dtResultGerm Is Nothing Then Return False

        pb.Refresh()
        pb.Value = 0
        pb.Maximum = 100
        pb.Visible = True

        'insert some column
        Dim curveinsertworker As New DataTableToSQLite.DataTableToSQLite(dtResultGerm, GetString(81059), strDBPath)

        Try
            ' The worker runs on its own while this loop polls it. DoEvents keeps the form
            ' repainting and handles input until IsFinished is set.
            curveinsertworker.Start()
            While curveinsertworker.IsFinished = False
                pb.Value = curveinsertworker.CurrentProgress
                Application.DoEvents()
            End While

        Catch ex As Exception
            SuccesImport = True
        Finally
            curveinsertworker = Nothing
            ' Dropping the worker and forcing a collection releases the large table copy and the
            ' connection it held.
            GC.Collect()
        End Try


        'Write a XML file
        If dtResultGerm.Rows.Count > 0 And SuccesImport = True Then
            dtResultGerm.TableName = GetString(81059)
            dtResultGerm.AcceptChanges()

            'output in the XML file
            Dim XMLPathOutput As String = Path.Combine(SettingsModule.Settings.PathProjet, GetString(118833))
            ' The XML file is replaced rather than merged. A failed delete is ignored and WriteXml
            ' then tries to overwrite the file.
            If IO.File.Exists(XMLPathOutput) Then
                Try
                    IO.File.Delete(XMLPathOutput)
                Catch ex As Exception
                End Try
            End If

            Try
                dtResultGerm.WriteXml(XMLPathOutput)
            Catch ex As Exception
                MsgBox(ex.Message & GetString(118860), MsgBoxStyle.Information, GetString(118897))
            End Try

        End If

        If ShowResult = True Then
            ' The count is the number of rows parsed and kept by LoadCsvTable, which is not
            ' necessarily the number written.
            Dim Mg = MsgBox(CStr(dtResultGerm.Rows.Count) & GetString(118922), MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        End If

        Return True

    End Function

#End Region

    ''' <summary>
    ''' GetTableData loads the resource-named table, and Columns.IndexOf returns -1 when the column
    ''' name is absent.
    ''' </summary>
    Friend Function HasColumn(ByVal strColunVariableResults As String) As Boolean
        Dim strTable As String = GetString(118999)
        Dim dtVariableResults As New DataTable
        dtVariableResults = GetTableData(strTable)

        If dtVariableResults.Columns.IndexOf(strColunVariableResults) > -1 Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Builds one SQL batch and runs it with a single ExecuteNonQuery. The first statement is added
    ''' only when HasColumn reports the column missing, so repeated calls do not repeat it. The
    ''' method returns True or throws.
    ''' </summary>
    Friend Function ApplySchemaChanges(ByVal dbPath As String) As Boolean

        Dim strSQL As String = ""
        If Not HasColumn(GetString(119068)) Then
            strSQL = GetString(119083)
        End If

        strSQL = strSQL & _
        GetString(119184)

        strSQL = strSQL & GetString(119608)

        Using Cnx As New SQLiteConnection
            Cnx.ConnectionString = GetString(14581) & dbPath

            'va ouvrir la connexion
            Try
                If Cnx.State = ConnectionState.Closed Then
                    Cnx.Open()
                End If
            Catch ex As Exception
                Throw
            End Try

            Using cmd As New SQLiteCommand(strSQL, Cnx)
                Dim IRet As Integer = cmd.ExecuteNonQuery()
            End Using

            Cnx.Close()
        End Using

        Return True

    End Function

    ''' <summary>
    ''' Parses a semicolon-separated file whose first line holds the headers. It renames and keeps
    ''' only the known columns, converts timestamps and scaled values, then filters and sorts the
    ''' rows. Any exception is reported in a message box, and the function then returns Nothing.
    ''' </summary>
    Friend Function LoadCsvTable(ByVal Path_Csharp_File As String, ByVal appendData As Boolean, ByRef pb As ProgressBar, ByVal strProjection As String) As DataTable

        Dim Sr As StreamReader = Nothing
        Try
            Dim DictFields As New ArrayList
            Dim DictFieldNames As New ArrayList

            ' DictFields and DictFieldNames are paired by position, 12 entries each: the column
            ' taken from entry i of the first list is renamed to entry i of the second.
            DictFields.Add(GetString(81647))
            Dim indxGermMois As Integer = DictFields.Add(GetString(81672))
            Dim indxGermJour As Integer = DictFields.Add(GetString(81685))
            Dim indxGermAnnee As Integer = DictFields.Add(GetString(81700))
            Dim indxGermHeure As Integer = DictFields.Add(GetString(81719))
            Dim indxGermMinute As Integer = DictFields.Add(GetString(81737))
            Dim indxGermSecond As Integer = DictFields.Add(GetString(81760))
            Dim indxGermFlag As Integer = DictFields.Add(GetString(81783))
            DictFields.Add(GetString(81800))
            Dim indxIdGps As Integer = DictFields.Add(GetString(81817))
            DictFields.Add(GetString(81838))
            Dim indxProduits As Integer = DictFields.Add(GetString(81851))

            Dim indxName0 As Integer = DictFieldNames.Add(GetString(81866))
            DictFieldNames.Add(GetString(81877))
            Dim indxName2 As Integer = DictFieldNames.Add(GetString(81894))
            Dim indxName3 As Integer = DictFieldNames.Add(GetString(81935))
            Dim indxName4 As Integer = DictFieldNames.Add(GetString(81920))
            Dim indxName5 As Integer = DictFieldNames.Add(GetString(81942))
            DictFieldNames.Add(GetString(81981))
            Dim indxName7 As Integer = DictFieldNames.Add(GetString(82020))
            DictFieldNames.Add(GetString(82061))
            Dim indxName9 As Integer = DictFieldNames.Add(GetString(82102))
            Dim indxName10 As Integer = DictFieldNames.Add(GetString(82119))
            Dim indxName11 As Integer = DictFieldNames.Add(GetString(82156))

            Sr = New StreamReader(Path_Csharp_File)
            Dim s As String = Sr.ReadLine
            ' Every column is created untyped from the header. The values stay strings until the
            ' conversions below.
            Dim sColumn = s.Split(New Char() {";"c})

            Dim DtTemp As New DataTable

            For Each sCol In sColumn
                DtTemp.Columns.Add(New DataColumn(sCol))
            Next

            DtTemp.AcceptChanges()

            Dim n As Integer = 0
            pb.Value = 0
            pb.Maximum = 75000
            Do
                s = Sr.ReadLine
                n += 1
                ' At end of stream ReadLine returns Nothing, which VB compares equal to
                ' String.Empty, so control goes to the Else branch and leaves the loop. A blank
                ' line in the middle of the file is simply skipped.
                If s <> String.Empty Then
                    Dim DR As DataRow = DtTemp.NewRow
                    ' A line with more fields than the header has makes the ItemArray assignment
                    ' throw, which aborts the whole parse through the outer Catch.
                    DR.ItemArray() = s.Split(New Char() {";"c})
                    ' A line whose first field is not numeric is not added. A header line carried
                    ' in from a later concatenated file would be dropped this way.
                    If IsNumeric(DR(0)) Then DtTemp.Rows.Add(DR)
                Else
                    If Sr.EndOfStream Then Exit Do
                End If
                If pb.Value < pb.Maximum Then
                    pb.Value += 1
                    Application.DoEvents()
                Else
                    ' The line count is unknown, so the bar wraps back to zero every 75000 lines.
                    pb.Value = 0
                End If
            Loop

            DtTemp.AcceptChanges()

            'Change fields name
            For i = 0 To DictFields.Count - 1

                ' Late-bound calls whose member names come from resources find the column for
                ' DictFields(i) and set its name to DictFieldNames(i).
                CallByName(CallByName(DtTemp.Columns, GetString(82193), CallType.Get, CallByName(DtTemp.Columns, GetString(82202), CallType.Get, DictFields(i))), GetString(82217), CallType.Let, DictFieldNames(i))
            Next

            DtTemp.AcceptChanges()


            'delete colunm not present in the dictionary
            For i = DtTemp.Columns.Count - 1 To 0 Step -1
                If DictFieldNames.IndexOf(DtTemp.Columns(i).ColumnName) < 0 Then
                    DtTemp.Columns.Remove(DtTemp.Columns(i))
                End If
            Next
            DtTemp.AcceptChanges()

            Dim IndxRow As Integer = 0
            pb.Value = 0
            pb.Maximum = DtTemp.Rows.Count + 10

            For Each DRow As DataRow In DtTemp.Rows
                If Not IsDBNull(DRow(GetString(17750))) Then
                    Try
                        ' The stored value is seconds since 1970-01-01. For example, 86400 becomes
                        ' the second day of 1970, formatted with the resource pattern. Unparseable
                        ' values fall back to the current time.
                        DRow(GetString(17750)) = New DateTime(1970, 1, 1).AddSeconds(Val(DRow(GetString(17750)))).ToString(GetString(82238))
                    Catch ex As Exception
                        DRow(GetString(17750)) = Now.ToString(GetString(82238))
                    End Try
                End If

                If Not IsDBNull(DRow(GetString(82119))) Then
                    Try
                        ' Raw values are stored scaled by ten, so 125 becomes 12.5. A null or
                        ' failed value becomes 1.
                        DRow(GetString(82119)) = DRow(GetString(82119)) / 10
                    Catch ex As Exception
                        DRow(GetString(82119)) = 1
                    End Try
                Else
                    DRow(GetString(82119)) = 1
                End If

                If Not IsDBNull(DRow(GetString(82156))) Then
                    Try
                        DRow(GetString(82156)) = DRow(GetString(82156)) / 10
                    Catch ex As Exception
                        DRow(GetString(82156)) = 1
                    End Try
                Else
                    DRow(GetString(82156)) = 1
                End If

                If pb.Value < pb.Maximum Then
                    pb.Value += 1
                    Application.DoEvents()
                End If
            Next
            DtTemp.AcceptChanges()

            Dim vue As New DataView

            ' With a last import date, the view keeps only rows matched by the resource filter
            ' built around that date and sorts them. Otherwise only the sort is attempted, and a
            ' sort failure leaves the rows in file order.
            If strProjection <> "" Then
                vue = New DataView(DtTemp, GetString(82277) & strProjection & GetString(57362), GetString(82296), DataViewRowState.CurrentRows)
            Else
                vue = New DataView(DtTemp)

                Try
                    vue.Sort = GetString(82296)
                Catch ex As Exception

                End Try
            End If

            ' ToTable copies the view into a new table, so the returned rows are filtered and
            ' ordered.
            DtTemp = vue.ToTable
            DtTemp.AcceptChanges()
            Return DtTemp

        Catch ex As Exception
            Dim Mg = MsgBox(ex.Message & GetString(119707), MsgBoxStyle.OkOnly)
        Finally
            If Sr IsNot Nothing Then Sr.Close()
        End Try

    End Function
    ''' <summary>
    ''' Passed as the enumerator's progress callback so the UI keeps processing messages during long
    ''' directory scans.
    ''' </summary>
    Private Sub PumpMessages(ByVal current As Integer, ByVal total As Integer)

        Application.DoEvents()

    End Sub

    Private Sub LogFileProcessed(ByVal filePath As String)
        Dim msg As String = GetString(13455) & Path.GetFileNameWithoutExtension(filePath)
    End Sub

    ''' <summary>
    ''' Converts one source file into a uniquely named file in the temp folder. Any exception from
    ''' LmRear turns the result into "", which ImportWorkFiles treats as a skipped file.
    ''' </summary>
    Private Function ProcessRearFile(ByVal strfilepath As String) As String
        Dim strTempPath As String = Path.GetTempPath()
        Dim outputFilePrefix As String = GetString(81623)
        Dim outputFileSuffix As String = GetString(81638)

        Dim outputfile As String = NextAvailableFileName(strTempPath, outputFilePrefix, outputFileSuffix)
        outputfile = strTempPath & GetString(19239) & outputfile 'Ajouter le path au fichier

        Try
            Dim res = ClassLibrary1.UserControl1.LmRear(strfilepath, outputfile)
        Catch ex As Exception
            outputfile = ""
        End Try

        Return outputfile
    End Function

    ''' <summary>
    ''' Same naming scheme as ProcessRearFile, but this uses ReadGerm and has no Catch, so
    ''' conversion errors reach the caller.
    ''' </summary>
    Private Function ReadGermFile(ByVal strfilepath As String) As String
        Dim strTempPath As String = Path.GetTempPath()
        Dim outputFilePrefix As String = GetString(81623)
        Dim outputFileSuffix As String = GetString(81638)

        Dim outputfile As String = NextAvailableFileName(strTempPath, outputFilePrefix, outputFileSuffix)
        outputfile = strTempPath & GetString(19239) & outputfile 'Ajouter le path au fichier

        Dim res = ClassLibrary1.UserControl1.ReadGerm(strfilepath, outputfile)

        Return outputfile
    End Function

End Module
End Namespace
