' Windows Forms dialog that manages the project folders under My.Settings.PathProjet. It lists the
' folders holding a .gpkg file, copies feature rows between project caches, deletes projects, and
' updates a project from an imported file. On load CheckProjectFolders fills four project lists.
' The update path stages RunTime.gpkg and RunTime.mpk in a MONDOSSIER folder, appends rows from
' the chosen project's cache into that staged cache through CopyFromBDToBD, then swaps the staged
' files into the project through DeleteOldMediaFiles and can rename it. _copyFailed carries
' failure from CopyFromBDToBD back to ButUpdate_Click, which must clear it before copying.
Imports System.IO
Imports System.Data.SQLite

Imports ESRI.ArcGIS.Mobile.FeatureCaching

Namespace NORMENIA
''' <summary>
''' The caller reads its results after the form closes: _openedProjectFile and My.Settings.LastOpen.
''' Only ButUpdate_Click writes them, and only once every CopyFromBDToBD call in that run has left
''' _copyFailed False.
''' </summary>
Public Class FrmCopyDatatoProject

    ''' <summary>
    ''' Friend so the opening code can read it after Close. It holds a full path in the layout
    ''' PathProjet\name\name.gpkg. With renaming on, PathProjet C:\P and an import of D:\x\Site.gpkg
    ''' give C:\P\Site\Site.gpkg; with renaming off, name is the selected project.
    ''' </summary>
    Friend _openedProjectFile As String

    ''' <summary>
    ''' A sticky flag: CopyFromBDToBD only ever sets it to True and never clears it. ButUpdate_Click
    ''' resets it before its three copies and reads it afterwards. btnTransfert_Click neither resets
    ''' nor reads it.
    ''' </summary>
    Private _copyFailed As Boolean

    ''' <summary>
    ''' Rebuilds the project lists each time the form opens, so folders added or removed since the
    ''' last visit are reflected.
    ''' </summary>
    Private Sub FrmCopyDatatoProject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckProjectFolders()
    End Sub

    ''' <summary>
    ''' Rebuilds the four project lists from scratch. It runs at load and again after deletion, so
    ''' removed folders disappear. A project is any direct subfolder of PathProjet with at least one
    ''' .gpkg at its top level, and it is shown by its folder name. The lists are cleared first so
    ''' that running this again does not duplicate entries.
    ''' </summary>
    Private Sub CheckProjectFolders()
        ' Clearing the chosen import path makes ButUpdate_Click refuse to run until a file is
        ' picked again through btnImporter_Click or ButFindOnUSB_Click.
        LabNewProjet.Text = ""
        cboProjetsIn.Items.Clear()
        cboProjetsOut.Items.Clear()
        ListDelPrj.Items.Clear()
        CboMapToUpdate.Items.Clear()

        ' Creating the root first means GetDirectories below finds an empty folder on a first run
        ' rather than throwing DirectoryNotFoundException.
        If Not System.IO.Directory.Exists(My.Settings.PathProjet) Then
            Dim di As IO.DirectoryInfo = IO.Directory.CreateDirectory(My.Settings.PathProjet)
        End If

        If Not System.IO.Directory.Exists(My.Settings.PathProjet) Then
            System.IO.Directory.CreateDirectory(My.Settings.PathProjet)
        End If

        Dim folders() As String
        folders = System.IO.Directory.GetDirectories(My.Settings.PathProjet)

        Dim aFiles() As String
        Dim CDir As String
        Dim CDirName As String
        Dim Index As Integer

        For Each CDir In folders
            CDirName = System.IO.Path.GetFileName(CDir)
            aFiles = System.IO.Directory.GetFiles(CDir, "*.gpkg")

            ' Folders with no .gpkg are not treated as projects. They stay off all four lists,
            ' including the deletion list, so this form cannot delete them.
            If aFiles.Count > 0 Then
                Index = cboProjetsIn.Items.Add(CDirName)
                Index = cboProjetsOut.Items.Add(CDirName)

                Index = ListDelPrj.Items.Add(CDirName)
                Index = CboMapToUpdate.Items.Add(CDirName)

            End If
        Next

        ' Both transfer lists start on the same first project. btnTransfert_Click therefore
        ' rejects the transfer until the user changes one of them.
        If cboProjetsIn.Items.Count > 0 Then
            cboProjetsIn.SelectedIndex = 0
            cboProjetsOut.SelectedIndex = 0
        End If

        ' The match against defaultProject ignores case, so "Demo" selects "DEMO". A match also
        ' puts that name into CboMapToUpdate. Without a match, the input list keeps the first
        ' project.
        For Each itm As String In cboProjetsIn.Items
            If itm.ToLower = My.Settings.defaultProject.ToLower Then
                cboProjetsIn.SelectedItem = itm
                CboMapToUpdate.Text = itm
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes without touching settings or _openedProjectFile, so the caller sees no result.
    ''' </summary>
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
        GC.Collect()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the SQLite file pMapName, attaches pFileName as BdProjetSource, and runs a single
    ''' script of INSERT OR REPLACE statements for cost_method, cost_method_metadata, trackers and
    ''' trackpoints. The table qualifiers are the parts of ChaineConnection and CheminProjetSource
    ''' that come before "\mobile_data.db". If either string lacks that text, IndexOf gives -1,
    ''' Substring throws, and the catch shows the error and returns False. It returns True only when
    ''' the whole script ran.
    ''' </summary>
    Private Function CopyTablesFromDataBase(ByVal pFileName As String, ByVal pMapName As String, ByVal ChaineConnection As String, ByVal CheminProjetSource As String) As Boolean

        Try
            ' pMapName is a bare file path, turned here into a System.Data.SQLite connection
            ' string.
            Dim CheminTableGraphique As String = "Data Source=" & pMapName

            ' The qualifier keeps only the text before "\mobile_data.db". For example,
            ' "X\mobile_data.db" becomes "X", and the statements then read "INSERT OR REPLACE INTO
            ' X.cost_method".
            Dim CheminShapeSQLLite As String = ChaineConnection.Substring(0, ChaineConnection.IndexOf("\mobile_data.db"))

            ' The parameter is overwritten in place with its prefix, which names the schema the
            ' SELECTs read from.
            CheminProjetSource = CheminProjetSource.Substring(0, CheminProjetSource.IndexOf("\mobile_data.db"))

            Using MySQLiteConnect As New SQLiteConnection

            MySQLiteConnect.ConnectionString = CheminTableGraphique

            Dim sql As String = ""
            ' The file path goes between double quotes in the ATTACH. The statements are joined by
            ' semicolons, and one ExecuteNonQuery of System.Data.SQLite runs them in order.
            sql += "ATTACH """ & pFileName & """ AS BdProjetSource;"
            ' INSERT OR REPLACE deletes any destination row whose key or unique constraint
            ' conflicts and inserts the source row. Rows without a conflict are simply added. The
            ' four path parameters and the point parameter are cast to text on the way.
            sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                            ".cost_method ( cost_method_name, parameter_path_1, parameter_path_2, parameter_path_3, parameter_path_4, parameter_point, description ) " & _
                            "SELECT cost_method_name AS cost_method_name, cast(parameter_path_1 as text) AS parameter_path_1, cast(parameter_path_2 as text) AS parameter_path_2, " & _
                            "cast(parameter_path_3 as text) AS parameter_path_3, cast(parameter_path_4 AS TEXT) AS parameter_path_4, cast(parameter_point AS TEXT) AS parameter_point, description " & _
                            "FROM " & CheminProjetSource & ".cost_method;"
            sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                            ".cost_method_metadata ( total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method ) " & _
                            "SELECT total_cost_field_name as total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method " & _
                            "FROM " & CheminProjetSource & ".cost_method_metadata;"
            sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                            ".trackers ( tracker_id, definition, manager, guid, modified_date ) " & _
                            "SELECT tracker_id, definition, manager, guid, modified_date " & _
                            "FROM " & CheminProjetSource & ".trackers;"
            sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                            ".trackpoints ( trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date ) " & _
                            "SELECT trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date " & _
                            "FROM " & CheminProjetSource & ".trackpoints;"
            ' This second trackpoints statement also writes date_time_recorded, converted by
            ' storage type. Reals are divided by 10000000000 and then have 62135596800 subtracted.
            ' Integers use SQLite integer division before the cast, so 25000000000 gives 2, then
            ' 2.0 - 62135596800. Other types, including text and NULL, are copied unchanged.
            sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                            ".trackpoints ( trackpoint_id, tracker_id, description, date_time_recorded, manager, guid, modified_date, created_date ) "
            sql += "SELECT trackpoint_id, tracker_id, description, " & _
                            "CASE typeof(date_time_recorded) " & _
                            "WHEN ""real"" THEN date_time_recorded/10000000000 - 62135596800 " & _
                            "WHEN ""integer"" THEN CAST(date_time_recorded/10000000000 as real) - 62135596800 " & _
                            "ELSE date_time_recorded " & _
                            "END AS date_time_recorded, manager, guid, modified_date, created_date "
            sql += "FROM " & CheminProjetSource & ".trackpoints source;"

            ' The command is built from the script alone. It gets the connection next and opens it
            ' only if it is still closed.
            Dim cmd As New SQLiteCommand(sql)

            cmd.Connection = MySQLiteConnect

            If MySQLiteConnect.State = ConnectionState.Closed Then
                MySQLiteConnect.Open()
            End If

            ' One call runs the whole script. No transaction wraps it here, so each statement
            ' commits on its own, and statements that ran before a failing one remain applied.
            Dim myadapter2 = cmd.ExecuteNonQuery()
            cmd.Connection.Close()

            MySQLiteConnect.Close()
            End Using


            Return True

        Catch ex As Exception
            ' The caller only gets False; the error text goes to the user in a message box.
            MsgBox(ex.Message & vbCrLf & "Still running...", MsgBoxStyle.Critical, "")
            Return False
        Finally
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Runs the same attach-and-upsert script as CopyTablesFromDataBase, with two differences: a
    ''' transaction wraps the inserts, and the attached database is detached at the end. Its
    ''' cost_method_metadata insert uses SELECT DISTINCT, so identical source rows collapse into one
    ''' before the upsert. It returns True when the script ran and False after showing the error.
    ''' </summary>
    Private Function MergeTablesFromDataBase(ByVal pFileName As String, ByVal pMapName As String, ByVal ChaineConnection As String, ByVal CheminProjetSource As String) As Boolean

        Try
            Dim CheminTableGraphique As String = "Data Source=" & pMapName

            Dim CheminShapeSQLLite As String = ChaineConnection.Substring(0, ChaineConnection.IndexOf("\mobile_data.db"))

            CheminProjetSource = CheminProjetSource.Substring(0, CheminProjetSource.IndexOf("\mobile_data.db"))

            Using MySQLiteConnect As New SQLiteConnection
                MySQLiteConnect.ConnectionString = CheminTableGraphique

                Dim sql As String = ""
                sql += "ATTACH """ & pFileName & """ AS BdProjetSource;"
                ' If a statement fails, COMMIT and DETACH are never reached. The Using block then
                ' disposes the connection, and SQLite rolls back an uncommitted transaction when
                ' its connection closes. The destination therefore keeps its earlier state.
                sql += "BEGIN TRANSACTION;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".cost_method ( cost_method_name, parameter_path_1, parameter_path_2, parameter_path_3, parameter_path_4, parameter_point, description ) " & _
                                "SELECT cost_method_name AS cost_method_name, cast(parameter_path_1 as text) AS parameter_path_1, cast(parameter_path_2 as text) AS parameter_path_2, " & _
                                "cast(parameter_path_3 as text) AS parameter_path_3, cast(parameter_path_4 AS TEXT) AS parameter_path_4, cast(parameter_point AS TEXT) AS parameter_point, description " & _
                                "FROM " & CheminProjetSource & ".cost_method;"
                ' DISTINCT removes rows that are equal in all six selected columns. Rows that
                ' differ in any column are all inserted and may still replace one another through
                ' the conflict rule.
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".cost_method_metadata ( total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method ) " & _
                                "SELECT DISTINCT total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method " & _
                                "FROM " & CheminProjetSource & ".cost_method_metadata;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackers ( tracker_id, definition, manager, guid, modified_date ) " & _
                                "SELECT tracker_id, definition, manager, guid, modified_date " & _
                                "FROM " & CheminProjetSource & ".trackers;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackpoints ( trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date ) " & _
                                "SELECT trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date " & _
                                "FROM " & CheminProjetSource & ".trackpoints;"
                ' The trackpoints rows are read through the alias source. The date conversion
                ' matches the one in CopyTablesFromDataBase.
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackpoints ( trackpoint_id, tracker_id, description, date_time_recorded, manager, guid, modified_date, created_date ) " & _
                                "SELECT source.trackpoint_id, source.tracker_id, source.description, "
                sql += "CASE typeof(source.date_time_recorded) " & _
                                "WHEN ""real"" THEN source.date_time_recorded/10000000000 - 62135596800 " & _
                                "WHEN ""integer"" THEN CAST(source.date_time_recorded/10000000000 as real) - 62135596800 " & _
                                "ELSE source.date_time_recorded " & _
                                "END AS date_time_recorded, source.manager, source.guid, source.modified_date, source.created_date "
                sql += "FROM " & CheminProjetSource & ".trackpoints source;"
                sql += "COMMIT;"
                ' DETACH comes after COMMIT because SQLite refuses to detach a database while a
                ' transaction is open.
                sql += "DETACH BdProjetSource;"

                Using MyCommand As New SQLiteCommand(sql)
                    MyCommand.Connection = MySQLiteConnect

                    If MySQLiteConnect.State = ConnectionState.Closed Then
                        MySQLiteConnect.Open()
                    End If

                    ' A failure in any statement surfaces here as an exception and goes to the
                    ' catch below.
                    Dim myadapter2 = MyCommand.ExecuteNonQuery()
                    MyCommand.Connection.Close()
                    MyCommand.Dispose()
                End Using

                MySQLiteConnect.Close()
                MySQLiteConnect.Dispose()
            End Using

            Return True

        Catch ex As Exception
            Dim rep As MsgBoxResult = MsgBox(ex.Message & vbCrLf & "Still running...", MsgBoxStyle.Critical, "")
            Return False
        Finally
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Runs the same transactional script as MergeTablesFromDataBase, except that
    ''' cost_method_metadata is copied without DISTINCT. Duplicate source rows each go through
    ''' INSERT OR REPLACE in turn. It returns True on success and False after a message box.
    ''' </summary>
    Private Function UpdateTablesFromDataBase(ByVal pFileName As String, ByVal pMapName As String, ByVal ChaineConnection As String, ByVal CheminProjetSource As String) As Boolean

        Try
            Dim CheminTableGraphique As String = "Data Source=" & pMapName
            Dim CheminShapeSQLLite As String = ChaineConnection.Substring(0, ChaineConnection.IndexOf("\mobile_data.db"))

            CheminProjetSource = CheminProjetSource.Substring(0, CheminProjetSource.IndexOf("\mobile_data.db"))

            Using MySQLiteConnect As New SQLiteConnection

                MySQLiteConnect.ConnectionString = CheminTableGraphique
                Dim sql As String = ""
                sql += "ATTACH """ & pFileName & """ AS BdProjetSource;"
                sql += "BEGIN TRANSACTION;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".cost_method ( cost_method_name, parameter_path_1, parameter_path_2, parameter_path_3, parameter_path_4, parameter_point, description ) " & _
                                "SELECT cost_method_name AS cost_method_name, cast(parameter_path_1 as text) AS parameter_path_1, cast(parameter_path_2 as text) AS parameter_path_2, " & _
                                "cast(parameter_path_3 as text) AS parameter_path_3, cast(parameter_path_4 AS TEXT) AS parameter_path_4, cast(parameter_point AS TEXT) AS parameter_point, description " & _
                                "FROM " & CheminProjetSource & ".cost_method;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".cost_method_metadata ( total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method ) " & _
                                "SELECT total_cost_field_name as total_cost_field_name, total_cost_field_alias, unit_cost_field_name, unit_cost_field_alias, units, cm_id_cost_method " & _
                                "FROM " & CheminProjetSource & ".cost_method_metadata;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackers ( tracker_id, definition, manager, guid, modified_date ) " & _
                                "SELECT tracker_id, definition, manager, guid, modified_date " & _
                                "FROM " & CheminProjetSource & ".trackers;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackpoints ( trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date ) " & _
                                "SELECT trackpoint_id, tracker_id, description, manager, guid, modified_date, created_date " & _
                                "FROM " & CheminProjetSource & ".trackpoints;"
                sql += "INSERT OR REPLACE INTO " & CheminShapeSQLLite & _
                                ".trackpoints ( trackpoint_id, tracker_id, description, date_time_recorded, manager, guid, modified_date, created_date ) "
                sql += "SELECT source.trackpoint_id, source.tracker_id, source.description, " & _
                                "CASE typeof(source.date_time_recorded) " & _
                                "WHEN ""real"" THEN source.date_time_recorded/10000000000 - 62135596800 " & _
                                "WHEN ""integer"" THEN CAST(source.date_time_recorded/10000000000 as real) - 62135596800 " & _
                                "ELSE source.date_time_recorded " & _
                                "END AS date_time_recorded, source.manager, source.guid, source.modified_date, source.created_date "
                ' The leading space only separates the words from the CASE expression above; the
                ' SQL is otherwise the same as in MergeTablesFromDataBase.
                sql += " FROM " & CheminProjetSource & ".trackpoints source;"
                sql += "COMMIT;"
                sql += "DETACH BdProjetSource;"

                Using MyCommand As New SQLiteCommand(sql)
                    MyCommand.Connection = MySQLiteConnect

                    ' open connection (if not already open)
                    If MySQLiteConnect.State = ConnectionState.Closed Then
                        MySQLiteConnect.Open()
                    End If

                    ' execute the command
                    MyCommand.ExecuteNonQuery()
                    MyCommand.Connection.Close()
                    MyCommand.Dispose()
                End Using

                MySQLiteConnect.Close()
                MySQLiteConnect.Dispose()
            End Using

            Return True

        Catch ex As Exception
            Dim rep As MsgBoxResult = MsgBox(ex.Message & vbCrLf & "Still running...", MsgBoxStyle.Critical, "")

            Return False
        Finally
            GC.Collect()
        End Try

    End Function

    Private Sub GetTableName(ByVal ConnectionString As String, ByRef BdNewBase As String, ByRef BdProjetSource As String)

        Dim sql As String = "attach ""table_info("

        Dim ctbl As New ArrayList
        Dim cTables As New ArrayList

        Dim mytable As System.Data.DataTable
        Dim CheminTableGraphique As String
        Dim SQLiteConnect As SQLiteConnection = Nothing
        Dim j As Integer

        Try
            CheminTableGraphique = "Data Source=" & ConnectionString

            SQLiteConnect = New SQLiteConnection
            SQLiteConnect.ConnectionString = CheminTableGraphique

            ' The connection is opened only so GetSchema can list the tables. Column reads below
            ' go through SelectFromTable, which uses its own connection.
            If SQLiteConnect.State = ConnectionState.Closed Then SQLiteConnect.Open()

            ' for each datatable row in collection, get the tablename value
            mytable = SQLiteConnect.GetSchema("Tables")
            For Each row As DataRow In mytable.Rows
                ' GetSchema("Tables") yields one row per table, with its name in TABLE_NAME. Only
                ' names with that exact ending are kept.
                If row("TABLE_NAME").ToString.EndsWith("\mobile_data.db") Then ctbl.Add(row("TABLE_NAME"))

            Next

            For i = 0 To ctbl.Count - 1
                sql = "PRAGMA table_info(""" + ctbl(i) + """);"

                mytable = SelectFromTable(sql, ConnectionString)

                Dim cTableColumns As New ArrayList

                cTableColumns = getTableSchema(True)

                ' cTables is reused for each table, so it is cleared before collecting this
                ' table's column names.
                cTables.Clear()

                For Each colRow As DataRow In mytable.Rows
                    cTables.Add(colRow("name").ToString)
                Next

                ' The loop stops at the first expected name the table lacks. If none is missing,
                ' the For leaves j equal to the list's Count. For example, with all seven present
                ' j ends at 7, and with the third one missing j stays at 2.
                For j = 0 To cTableColumns.Count - 1

                    If cTables.IndexOf(cTableColumns(j)) < 0 Then
                        Exit For

                    End If

                Next
                ' 7 is the length of getTableSchema(True), so this holds only when that check loop
                ' found every name.
                If j = 7 Then
                    BdNewBase = CStr(ctbl(i))
                End If
                ' The same loop variable is reused for the second list, so its result has to be
                ' read before this point.
                cTableColumns = getTableSchema(False)
                For j = 0 To cTableColumns.Count - 1

                    If cTables.IndexOf(cTableColumns(j)) < 0 Then
                        Exit For

                    End If

                Next
                ' 5 is the length of getTableSchema(False). This matches only when every name of
                ' that list is among the columns.
                If j = 5 Then
                    BdProjetSource = CStr(ctbl(i))
                End If
            Next

        Catch ex As Exception
            ' The message language follows UseFrench. Tables matched before the error have already
            ' written their ByRef result.
            If My.Settings.UseFrench Then
                MsgBox("Erreur de connexion à " & ConnectionString & ex.Message, MsgBoxStyle.Critical, "")
            Else
                Dim rep As MsgBoxResult = MsgBox("Connection errror to " & ConnectionString & ex.Message, MsgBoxStyle.Critical, "")

            End If

        Finally
            ' Disposing closes the connection on both outcomes.
            If SQLiteConnect IsNot Nothing Then SQLiteConnect.Dispose()

            GC.Collect()

        End Try


    End Sub



    ''' <summary>
    ''' Builds the name lists GetTableName checks against. True gives seven entries and False gives
    ''' five. Repeated names count toward those lengths, and GetTableName compares its loop counter
    ''' with exactly 7 and 5, so changing either list means changing those numbers too.
    ''' </summary>
    Private Function getTableSchema(ByVal FirstTable As Boolean) As ArrayList
        Dim cTables As New ArrayList

        If FirstTable Then
            cTables.Add("cost_method")
            cTables.Add("cost_method_metadata")
            cTables.Add("trackers")
            cTables.Add("trackers")

            cTables.Add("trackpoints")

            cTables.Add("trackpoints")
            cTables.Add("trackpoints")


        Else
            cTables.Add("cost_method")


            cTables.Add("cost_method_metadata")

            cTables.Add("trackers")

            cTables.Add("trackers")

            cTables.Add("trackers")
        End If


        Return cTables

    End Function

    ''' <summary>
    ''' SQLiteDataAdapter opens and closes its own connection from the connection string built from
    ''' ConnectionString, a file path. It returns the filled table, or Nothing after a message box
    ''' on failure. The message shows the path rather than the query.
    ''' </summary>
    Private Function SelectFromTable(ByVal sql As String, ByVal ConnectionString As String) As DataTable

        Try
            Dim CheminTableGraphique As String = "Data Source=" & ConnectionString

            Dim SelectTable As New DataTable
            ' fill the datatable
            Dim adapter As New SQLiteDataAdapter(sql, CheminTableGraphique)
            Dim myadapter = adapter.Fill(SelectTable)
            ' Dispose of provider
            adapter.Dispose()
            ' Return the new datatable
            Return SelectTable
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Requete SQL:" & ConnectionString, MsgBoxStyle.Critical, "")
            Return Nothing
        Finally

            GC.Collect()
        End Try


    End Function

    ''' <summary>
    ''' Copies cost_method and trackpoints rows from the input project's cache into the output
    ''' project's cache, after checking that the two names differ and asking the user to confirm.
    ''' Each cache is opened on the project folder PathProjet\name.
    ''' </summary>
    Private Sub btnTransfert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransfert.Click
        ' Projects are compared by displayed name, which is their folder name, so two different
        ' folders never count as the same project.
        If cboProjetsIn.Text = cboProjetsOut.Text Then
            Dim rep As MsgBoxResult = MsgBox(GWaypointstart_project_and_end_project_are_the_same_, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
            Exit Sub
        End If
        Dim rep4 = MsgBox(GChangeProjectText + cboProjetsIn.Text + GChangeProjectText1 + cboProjetsOut.Text + " ?", MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
        If rep4 = MsgBoxResult.No Then Exit Sub

        Dim CheminProjet As String = My.Settings.PathProjet

        Dim RunTimeExportMapName As String = System.IO.Path.Combine(CheminProjet, cboProjetsIn.Text & ".gpkg")
        Dim projectMap As String = System.IO.Path.Combine(CheminProjet, cboProjetsOut.Text & ".gpkg")

        ' Both caches must be open before CopyFromBDToBD reads their feature sources.
        Dim MobileCache As New MobileCache(System.IO.Path.Combine(CheminProjet, cboProjetsIn.Text))
        MobileCache.Open()

        Dim MobileCache2 As New MobileCache(System.IO.Path.Combine(CheminProjet, cboProjetsOut.Text))
        MobileCache2.Open()

        ' Rows are copied in this order: cost_method first, then trackpoints. The trackers table
        ' is not copied here.
        CopyFromBDToBD(MobileCache, MobileCache2, "cost_method")
        CopyFromBDToBD(MobileCache, MobileCache2, "trackpoints")
        ' These closes are reached even when a copy fails, because CopyFromBDToBD catches its own
        ' errors.
        MobileCache.Close()
        MobileCache2.Close()

        Dim rep3 = MsgBox(GProcessCopiedOK, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        Me.Close()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Appends every row of tableName in the first cache to the same table in the second. Rows
    ''' always go in as new rows and are never matched against existing ones, so copying twice adds
    ''' them twice. Values are assigned by source column name, so the destination needs every source
    ''' column. Errors are shown and swallowed, and set _copyFailed for callers that check it.
    ''' </summary>
    Private Sub CopyFromBDToBD(ByVal MobileCache As MobileCache, ByVal MobileCache2 As MobileCache, ByVal tableName As String)


        Try
            'Obtain the feature table

            ' transform IReadOnlyCollection<SourceDataColumn> to List
            Dim ListIReadOnlyCollection As List(Of String) = MobileCache.FeatureSources(tableName).Columns.Select(Function(col) col.ColumnName).ToList

            ' The column list is taken from the source and also requested from the destination. If
            ' the destination lacks any of these columns, GetDataTable throws, the catch sets
            ' _copyFailed, and nothing is added.
            Dim myDatatable = MobileCache.FeatureSources(tableName).GetDataTable(New QueryFilter, ListIReadOnlyCollection.ToArray)

            ' The destination table only serves as the buffer new rows are added to and saved
            ' from. Its existing rows are read along with it.
            Dim myFeatureDatatable = MobileCache2.FeatureSources(tableName).GetDataTable(New QueryFilter, ListIReadOnlyCollection.ToArray)

            ' DoEvents keeps the window painting during long copies. Buttons stay clickable while
            ' it runs.
            Application.DoEvents()
            Dim CountCommit As Integer = 0

            ProgressBar1.Visible = True
            ProgressBar1.Value = 0
            ' The maximum is the source row count. With zero rows the loop is skipped, and the
            ' final save below still runs with nothing pending.
            ProgressBar1.Maximum = myDatatable.Rows.Count
            Application.DoEvents()
            'Insertion des enregistrements dans la table
            For Each drow As FeatureDataRow In myDatatable.Rows

                CountCommit = CountCommit + 1
                Dim drowFeature = myFeatureDatatable.NewRow()
                'On recherche pour chaque colonne de FeatureLayer la colonne qui lui est associée dans le datatable
                For Each ColumnName As String In ListIReadOnlyCollection.Where(Function(col) col <> "modified_date" And col <> "created_date")
                    drowFeature(ColumnName) = drow(ColumnName)
                Next

                'On ajoute les valeurs au datatable
                myFeatureDatatable.Rows.Add(drowFeature)

                ' The guard keeps Value within Maximum. Setting a ProgressBar Value above Maximum
                ' raises an exception.
                If ProgressBar1.Value < ProgressBar1.Maximum Then
                    ProgressBar1.Value = ProgressBar1.Value + 1
                End If
                ' Pending rows are written every 5000 rows and the counter restarts. With 12000
                ' source rows, saves happen at rows 5000 and 10000, and the final save after the
                ' loop writes the remaining 2000.
                If CountCommit = 5000 Then
                    myFeatureDatatable.SaveInFeatureSource()
                    CountCommit = 0
                End If
                Application.DoEvents()
            Next

            Application.DoEvents()

            ' Always have to save the edits.

            Dim result As Integer = myFeatureDatatable.SaveInFeatureSource()

        Catch ex As Exception
            ' Setting the flag lets ButUpdate_Click stop before it replaces any project files.
            ' Rows saved by earlier batches of this table stay in the destination.
            _copyFailed = True
            MsgBox(ex.Message)
        Finally
            ' The bar is hidden and reset on both outcomes, so the next table's copy starts from
            ' zero.
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
        End Try

    End Sub

    ''' <summary>
    ''' Closes without producing a result for the caller.
    ''' </summary>
    Private Sub Butquit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butquit2.Click
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' After one confirmation, deletes every checked project folder recursively, with all its
    ''' files. The first failure stops the loop, and folders already deleted stay gone. The lists
    ''' are rebuilt afterwards in all cases, so the deleted projects drop off.
    ''' </summary>
    Private Sub ButDelPrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelPrj.Click
        Dim CheminProjet As String = My.Settings.PathProjet
        Dim CheminBaseGraphique As String
        Dim messageAEcrire As String = GSelectProjectsToDelete

        ' The confirmation text depends on the UseFrench setting.
        If (My.Settings.UseFrench = False) Then
            messageAEcrire = GDeleteAllMediaOf

        End If
        Dim rep As MsgBoxResult = MsgBox(messageAEcrire, MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
        If rep = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            ' Checked items hold folder names exactly as CheckProjectFolders added them, so
            ' combining them with PathProjet yields the folder to delete.
            For i = 0 To ListDelPrj.CheckedItems.Count - 1

                CheminBaseGraphique = System.IO.Path.Combine(My.Settings.PathProjet, CStr(ListDelPrj.CheckedItems(i)))
                Directory.Delete(CheminBaseGraphique, True)
            Next
        Catch ex As Exception
            Dim rep2 As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
        End Try

        CheckProjectFolders()

    End Sub

    ''' <summary>
    ''' Only records the chosen file path in LabNewProjet. Nothing is copied until ButUpdate_Click
    ''' runs, and cancelling keeps the previous choice.
    ''' </summary>
    Private Sub btnImporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImporter.Click
        Using dialog As New OpenFileDialog
            dialog.Filter = FiltreCarteGPKG
            If Not (dialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then
                LabNewProjet.Text = dialog.FileName
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Goes through every project folder holding a .gpkg and takes the first file found. It deletes
    ''' a Desktop file with the same base name and a .gpkg extension, then shows a completion
    ''' message. For example, a folder "Site" holding Site.gpkg removes Desktop\Site.gpkg if it
    ''' exists.
    ''' </summary>
    Private Function IniProjectDatabase() As Boolean

        Dim desktopPath As String

        'Cleaning desktop of old filename from importing data

        desktopPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        Dim PrjName As String = My.Settings.defaultProject
        Dim mapPath As String

        Dim folders() As String
        folders = System.IO.Directory.GetDirectories(My.Settings.PathProjet)


        Dim aFiles() As String
        Dim CDir As String
        Dim CDirName As String


        For Each CDir In folders
            CDirName = System.IO.Path.GetFileName(CDir)
            aFiles = System.IO.Directory.GetFiles(CDir, "*.gpkg")

            If aFiles.Count > 0 Then
                mapPath = aFiles(0)

                ' A project whose first file path equals
                ' MONDOSSIER\defaultProject\defaultProject.gpkg is left out of the cleanup.
                If mapPath <> System.IO.Path.Combine("MONDOSSIER\" & PrjName, PrjName & ".gpkg") Then
                    mapPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), System.IO.Path.GetFileNameWithoutExtension(mapPath) & ".gpkg")
                    If System.IO.File.Exists(mapPath) Then
                        System.IO.File.Delete(mapPath)
                    End If
                End If
            End If
        Next
        'End of cleaning
        If My.Settings.UseFrench = True Then
            Dim rep1 As MsgBoxResult = MsgBox(GMessageImportMapOK, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

        Else
            Dim rep1 As MsgBoxResult = MsgBox(GMessageImportMapOK_english, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

        End If

    End Function


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Updates the project chosen in CboMapToUpdate from the imported file. The steps run in order:
    ''' validate the path, stage the RunTime files, append the project's rows into the staged cache,
    ''' swap the staged files into the project, optionally rename, save settings and close. Any copy
    ''' failure stops the method before the swap.
    ''' </summary>
    Private Sub ButUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButUpdate.Click

        ' Both checks have to pass before anything is copied: a file must have been picked, and it
        ' must still exist.
        If LabNewProjet.Text = "" Then
            Dim rep As MsgBoxResult = MsgBox(GProject4UpdateNotFound, MsgBoxStyle.Exclamation, My.Settings.NORMENIA_Version)
            Exit Sub

        Else
            If System.IO.File.Exists(LabNewProjet.Text) = False Then
                If My.Settings.UseFrench Then
                    MsgBox(GFileNotexists, MsgBoxStyle.Exclamation, My.Settings.NORMENIA_Version)
                Else
                    Dim rep As MsgBoxResult = MsgBox(GFileNotexists, MsgBoxStyle.Exclamation, My.Settings.NORMENIA_Version)
                End If

                Exit Sub
            End If
        End If

        Dim CheminProjet As String = My.Settings.PathProjet
        Dim CheminBaseGraphique As String = System.IO.Path.Combine(CheminProjet, CboMapToUpdate.Text & ".gpkg")
        Dim RunTimeExportMapName As String = System.IO.Path.Combine(CheminProjet, CboMapToUpdate.Text & "RunTime.gpkg")
        ' The picked file's own name is not copied. RunTime.gpkg and RunTime.mpk are taken from
        ' the picked file's folder, and both must exist there for the copies below.
        Dim FileImportedName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(LabNewProjet.Text), "RunTime.gpkg")

        Dim FileImportedCopy = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(LabNewProjet.Text), "RunTime.mpk")

        ' This is a relative path, resolved against the process's current directory.
        Dim DesktopDirectoryPath = "MONDOSSIER"

        If System.IO.Directory.Exists(DesktopDirectoryPath) = False Then
            ' If the path does not exist, create it.
            Dim di As IO.DirectoryInfo = IO.Directory.CreateDirectory(DesktopDirectoryPath)
        End If

        ' Earlier staged copies are removed first because File.Copy without overwrite throws when
        ' the target exists. Delete errors are ignored here.
        If System.IO.File.Exists((System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.gpkg"))) Then
            Try
                System.IO.File.Delete((System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.gpkg")))
            Catch ex As Exception
            End Try

        End If

        If System.IO.File.Exists((System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.mpk"))) Then
            Try
                System.IO.File.Delete((System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.mpk")))
            Catch ex As Exception
            End Try
        End If

        System.IO.File.Copy(FileImportedName, System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.gpkg"))
        System.IO.File.Copy(FileImportedCopy, System.IO.Path.Combine(DesktopDirectoryPath, "RunTime.mpk"))


        ' From here on, the staged copy stands for the imported file, and its folder is opened as
        ' a cache.
        FileImportedName = IO.Path.Combine(DesktopDirectoryPath, "RunTime.gpkg")


        ' MobileCache2 is the existing project and acts as the source. MobileCache3 is the staged
        ' import and acts as the destination. Rows recorded in the project are thus appended into
        ' the imported version before that version replaces the project.
        Using MobileCache2 As New MobileCache(System.IO.Path.Combine(CheminProjet, CboMapToUpdate.Text))
            MobileCache2.Open()

            Using MobileCache3 As New MobileCache(System.IO.Path.GetDirectoryName(FileImportedName))

                MobileCache3.Open()

                ' The flag has to be cleared here, because CopyFromBDToBD only ever sets it to
                ' True.
                _copyFailed = False
                CopyFromBDToBD(MobileCache2, MobileCache3, "cost_method")
                CopyFromBDToBD(MobileCache2, MobileCache3, "trackpoints")
                CopyFromBDToBD(MobileCache2, MobileCache3, "trackers")

                MobileCache3.Close()

            End Using

            MobileCache2.Close()

        End Using

        ' Any failed table ends the update here. The project files are left in place, and the
        ' staged files in MONDOSSIER keep whatever rows were saved.
        If _copyFailed Then Exit Sub


        If My.Settings.UseFrench Then
            Dim rep1 As MsgBoxResult = MsgBox(GProcessCopiedOK, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

        Else
            MsgBox(GMessageImportMapOK_english, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)

        End If


        ' This call uses the current CboMapToUpdate name to find the files to archive, so it has
        ' to run before the rename below changes that name on disk.
        DeleteOldMediaFiles(DesktopDirectoryPath)

        ' The first .gpkg in the project folder is renamed to the imported file's base name (when
        ' the names differ), then the folder itself. This keeps the PathProjet\name\name.gpkg
        ' layout that _openedProjectFile assumes.
        If ChkDontRename.Checked = False Then

            ' The base name of the first .gpkg in the project folder decides which file is
            ' renamed.
            Dim NewProjectName As String = GetFileName(CheminProjet & "\" & CboMapToUpdate.Text)
            Dim OldFilename As String = System.IO.Path.Combine(CheminProjet & "\" & CboMapToUpdate.Text, NewProjectName & ".gpkg")
            Dim NewFileName As String = System.IO.Path.Combine(CheminProjet & "\" & CboMapToUpdate.Text, System.IO.Path.GetFileNameWithoutExtension(LabNewProjet.Text) & ".gpkg")

            ' Rename here is the Visual Basic runtime's file rename. It moves the file within the
            ' same folder.
            If OldFilename <> NewFileName Then Rename(OldFilename, NewFileName)

            Dim initName As String = System.IO.Path.Combine(CheminProjet, CboMapToUpdate.Text)
            Dim DestName = System.IO.Path.GetFileNameWithoutExtension(LabNewProjet.Text)

            ' RenameDirectory takes only the new folder name, not a path. For example, initName
            ' C:\P\Old with DestName New becomes C:\P\New.
            If DestName <> System.IO.Path.GetFileNameWithoutExtension(initName) Then
                My.Computer.FileSystem.RenameDirectory(initName, DestName)
            End If

            _openedProjectFile = System.IO.Path.Combine(CheminProjet & "\" & System.IO.Path.GetFileNameWithoutExtension(LabNewProjet.Text), System.IO.Path.GetFileNameWithoutExtension(LabNewProjet.Text) & ".gpkg")
            My.Settings.LastOpen = System.IO.Path.GetFileNameWithoutExtension(LabNewProjet.Text)
        Else
            My.Settings.LastOpen = CboMapToUpdate.SelectedItem.ToString
            _openedProjectFile = System.IO.Path.Combine(CheminProjet & "\" & System.IO.Path.GetFileNameWithoutExtension(CboMapToUpdate.SelectedItem.ToString), System.IO.Path.GetFileNameWithoutExtension(CboMapToUpdate.SelectedItem.ToString) & ".gpkg")
        End If

        ' Saving keeps LastOpen across application restarts.
        My.Settings.Save()

        Threading.Thread.Sleep(5000)

        Me.Close()
        GC.Collect()


    End Sub

    ''' <summary>
    ''' Returns the base name of the first .gpkg that GetFiles reports in initialPath; for a folder
    ''' holding Site.gpkg the result is "Site". With no .gpkg present the loop never runs and the
    ''' result is Nothing.
    ''' </summary>
    Private Function GetFileName(ByVal initialPath As String) As String

        Dim Dirfiles() As String = System.IO.Directory.GetFiles(initialPath, "*.gpkg")
        Dim FileName As String
        Dim sFile As String
        For Each sFile In Dirfiles

            FileName = System.IO.Path.GetFileNameWithoutExtension(sFile)

            Exit For
        Next

        Return FileName


    End Function

    ''' <summary>
    ''' Archives PathProjet\name\name.gpkg and PathProjet\name\nameRunTime.gpkg into ARCHIVES_MEDIAS, puts the
    ''' staged files from CurrentMappedToDelete in their place, then purges old archives. The moves
    ''' come first because File.Copy will not overwrite. A project file that is missing is not
    ''' archived.
    ''' </summary>
    Private Function DeleteOldMediaFiles(ByVal CurrentMappedToDelete As Object) As Boolean

        Dim CheminProject As String
        CheminProject = My.Settings.PathProjet

        ' Archives from every project go into this one folder under PathProjet.
        Dim PathMediaBase As String = System.IO.Path.Combine(CheminProject, "ARCHIVES_MEDIAS")

        If Not System.IO.Directory.Exists(PathMediaBase) Then
            ' If the path does not exist, create it.
            Dim di As IO.DirectoryInfo = IO.Directory.CreateDirectory(PathMediaBase)
        End If

        Dim timestring As String
        ' The stamp is an eight-digit date, a space, then a six-digit time. Two runs within the
        ' same second produce the same archive names, and File.Move then throws because the target
        ' exists.
        timestring = Now.ToString("yyyyMMdd HHmmss")

        Dim TargetMap As String
        Dim TargetSource As String

        ' Both paths are built from the project's current name, which assumes the layout
        ' PathProjet\name\name.gpkg.
        TargetMap = System.IO.Path.Combine(System.IO.Path.Combine(CheminProject, CboMapToUpdate.Text), CboMapToUpdate.Text & ".gpkg")
        TargetSource = System.IO.Path.Combine(System.IO.Path.Combine(CheminProject, CboMapToUpdate.Text), CboMapToUpdate.Text & "RunTime.gpkg")

        If System.IO.File.Exists(TargetMap) Then System.IO.File.Move(TargetMap, System.IO.Path.Combine(PathMediaBase, timestring & ".gpkg"))
        If System.IO.File.Exists(TargetSource) Then System.IO.File.Move(TargetSource, System.IO.Path.Combine(PathMediaBase, timestring & "RunTime.gpkg"))

        Dim ProjectSource As String
        ProjectSource = CStr(CurrentMappedToDelete)

        ' These copies fail if the staged files are missing from CurrentMappedToDelete, which is
        ' passed as a folder path and converted with CStr.
        System.IO.File.Copy(System.IO.Path.Combine(ProjectSource, "RunTime.gpkg"), TargetMap)
        System.IO.File.Copy(System.IO.Path.Combine(ProjectSource, "RunTime.mpk"), TargetSource)

        ' Old archives are purged only after the new files are in place.
        Dim RemoveOldMediaFiles As Boolean = RemoveMediaFiles()
        Return True

    End Function

    ''' <summary>
    ''' Deletes every file in ARCHIVES_MEDIAS created more than five days ago. For example, a file
    ''' created six days ago gives TotalDays 6, which is above 5, so it is deleted; one created
    ''' exactly five days ago is kept. A failed delete is skipped and the rest are still tried.
    ''' </summary>
    Private Function RemoveMediaFiles() As Boolean

        Dim CheminProject As String
        CheminProject = My.Settings.PathProjet

        Dim PathMediaBase As String = System.IO.Path.Combine(CheminProject, "ARCHIVES_MEDIAS")

        If Directory.Exists(PathMediaBase) Then
            Dim files As String() = Directory.GetFiles(PathMediaBase)
            For Each file2 As String In files
                Dim fi As New FileInfo(file2)
                Dim span = Now.Subtract(fi.CreationTime)
                If span.TotalDays > 5 Then
                    Try
                        fi.Delete()
                    Catch ex As Exception
                    End Try

                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Shows the FrmMapFromStick picker as a modal dialog and takes its _selectedProject as the
    ''' import path. An empty selection keeps the previous path. The form's field can still be read
    ''' after Close, because the object is only disposed afterwards.
    ''' </summary>
    Private Sub ButFindOnUSB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButFindOnUSB.Click

        Dim result As String = ""

        Dim FichierImportForm As New FrmMapFromStick
        Dim myrep As DialogResult = FichierImportForm.ShowDialog()

        FichierImportForm.Close()

        If FichierImportForm._selectedProject <> "" Then
            LabNewProjet.Text = FichierImportForm._selectedProject
        End If

        FichierImportForm.Dispose()

    End Sub

    ''' <summary>
    ''' Asks for confirmation in the current language, then runs IniProjectDatabase to remove the
    ''' Desktop .gpkg files that match the project files.
    ''' </summary>
    Private Sub ButDelShortCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelShortCut.Click

        Dim ResultMessageW = GMessageDeleteAllshorCuts

        If My.Settings.UseFrench = False Then
            ResultMessageW = GMessageDeleteAllshorCuts_EN
        End If

        Dim result As MsgBoxResult = MsgBox(ResultMessageW, MsgBoxStyle.YesNo, GWaypoint)
        If result = MsgBoxResult.No Then
            Exit Sub
        End If

        Dim resultDelete As Boolean = IniProjectDatabase()


    End Sub
End Class
End Namespace
