' Upgrades a local database file from a remote database, with a progress bar kept on screen
' throughout. RunDatabaseUpdate reads values from the local file and uses them to build two remote
' queries. It copies each query's rows into a local table and runs schema commands in between.
' Every background query, command and table update is waited on the same way: a loop polls
' IsFinished and calls Application.DoEvents so the form stays responsive. The steps depend on
' order, because each remote query is built from local state that the earlier steps read. The
' result is False only when the first fetch returns no table or no rows; every other path returns
' True.
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Environment
Imports System.ServiceProcess
Imports System.Management
Imports VALVOBEX.SQLiteEditor

Namespace Support
Partial Module ApplicationUpdater

#Region "NAV DB"

    Friend Function RunDatabaseUpdate(projectPath As String, pbProgress As ProgressBar) As Boolean

        '########## Modif le 28/01/2019 #########
        ' MAJ de "Champ_SRID" et "EPSG" dans table Bornes
        Dim OldPath As String
        Dim ori_extension As String
        Dim dt As New DataTable
        Dim opResult As OperationResult
        ' Every local command and table update below targets this file.
        OldPath = Path.Combine(Settings.PathProjet, ResourceStrings.GetString(58466))

        ' The value read here is placed between two fixed fragments of the first remote query, so
        ' it must be read before that query is built.
        ori_extension = ReadLatestValue(OldPath)


        Dim SQLstring As String
        'MAJ de EPSG pour les bornes qui sont en WGS84 et systeme Lambert 93
        SQLstring = ResourceStrings.GetString(123916) & ori_extension & ResourceStrings.GetString(124003)

        'alter champ_SRID in bornes from integer to CHAR(50)
        SQLstring &= ResourceStrings.GetString(112886)

        dt = New DataTable
        pbProgress.Visible = True
        pbProgress.Style = ProgressBarStyle.Marquee

        ' The Catch only traps exceptions raised while polling or pumping messages; after the
        ' message box, execution still goes on to read res.DataTable.
        Dim res As QueryResult = ExecuteQueryBackground(Settings.LogMateDbAse, SQLstring, "", "", True)
        Try
            While res.IsFinished = False
                Application.DoEvents()
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


        dt = res.DataTable

        pbProgress.Style = ProgressBarStyle.Blocks

        'test for AMENAGEMENT OR SIPEARCHIVE table
        SQLstring = ResourceStrings.GetString(68727)
        SQLstring &= ResourceStrings.GetString(124036)
        SQLstring &= ResourceStrings.GetString(97271)

        ' Each local command is framed by the same opening (68727) and closing (97271) fragments;
        ' ExecuteCommand's result is not checked here.
        ExecuteCommand(OldPath, SQLstring, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)

        'updating bornes table in databases
        If dt IsNot Nothing Then
            ' An empty or Nothing result stops the whole update with False, so the second import
            ' below never runs.
            If (dt.Rows.Count > 0) = True Then

                ' The table is named after the same target table passed to the update call, and
                ' AcceptChanges marks every row Unchanged before it is handed over.
                dt.TableName = ResourceStrings.GetString(112937)

                dt.AcceptChanges()
                pbProgress.Visible = True
                pbProgress.Value = 0
                pbProgress.Maximum = 100

                ' With Maximum at 100, CurrentProgress must stay between 0 and 100; a value
                ' outside that range makes the Value assignment throw ArgumentOutOfRangeException,
                ' and the Catch then ends the wait early.
                opResult = UpdateDatabaseTableWithDataTable(OldPath, dt, ResourceStrings.GetString(112937), True, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
                Try
                    While opResult.IsFinished = False
                        Application.DoEvents()
                        pbProgress.Value = opResult.CurrentProgress
                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Else
                Return False
            End If
        Else
            Return False
        End If

        'alter champ_SRID in bornes from integer to CHAR(50)
        SQLstring = ResourceStrings.GetString(68727)
        SQLstring &= ResourceStrings.GetString(112962)
        SQLstring &= ResourceStrings.GetString(97271)

        ExecuteCommand(OldPath, SQLstring, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)

        '!! delete secondary key of bornes in sqlite db
        SQLstring = ResourceStrings.GetString(68727)
        SQLstring &= ResourceStrings.GetString(113077)
        SQLstring &= ResourceStrings.GetString(97271)

        ExecuteCommand(OldPath, SQLstring, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)

        '################
        'TACHEIMPLANTER
        pbProgress.Visible = True
        Application.DoEvents()
        ' The last import date read from the local file is wrapped in two fragments to form the
        ' filter for BuildSelectQuery, so only data related to that date is fetched.
        Dim newsubPath = GetLastImportDate(OldPath)
        newsubPath = ResourceStrings.GetString(101634) & newsubPath & ResourceStrings.GetString(84258)

        SQLstring = BuildSelectQuery(newsubPath)
        pbProgress.Value = 0
        pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee

        ' res is reused and polled exactly like the first query.
        res = ExecuteQueryBackground(Settings.LogMateDbAse, SQLstring, "", "", True)
        Try
            While res.IsFinished = False
                Application.DoEvents()
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        dt = res.DataTable

        'in nav database table is dico_tacheimplanter

        'updating dico_tacheimplanter table in nav database
        If dt IsNot Nothing Then
            ' Unlike the first fetch, an empty or Nothing result here returns True: the remaining
            ' table steps are skipped, but the update still counts as done.
            If (dt.Rows.Count > 0) = True Then

                dt.TableName = ResourceStrings.GetString(113138)

                dt.AcceptChanges()

                pbProgress.Visible = True
                pbProgress.Value = 0
                pbProgress.Maximum = 100
                opResult = UpdateDatabaseTableWithDataTable(OldPath, dt, ResourceStrings.GetString(113138), True, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
                Try
                    While opResult.IsFinished = False
                        Application.DoEvents()
                        pbProgress.Value = opResult.CurrentProgress
                    End While
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                '!! delete secondary key of bornes in sqlite db
                SQLstring = ResourceStrings.GetString(68727)
                SQLstring &= ResourceStrings.GetString(113151)
                SQLstring &= ResourceStrings.GetString(113242)
                SQLstring &= ResourceStrings.GetString(124109)
                SQLstring &= ResourceStrings.GetString(113329)
                SQLstring &= ResourceStrings.GetString(113573)
                SQLstring &= ResourceStrings.GetString(97271)

                ' The Boolean results test to test4 are never checked, so a failed command does
                ' not stop the commands that follow.
                Dim test = ExecuteCommandWithProgress(OldPath, SQLstring, pbProgress)

                '################
                'create tachewc table for velleda
                '################
                SQLstring = ResourceStrings.GetString(68727)
                SQLstring &= ResourceStrings.GetString(113646)
                SQLstring &= ResourceStrings.GetString(113701)
                SQLstring &= ResourceStrings.GetString(114017)
                SQLstring &= ResourceStrings.GetString(97271)

                Dim test2 = ExecuteCommandWithProgress(OldPath, SQLstring, pbProgress)

                SQLstring = ResourceStrings.GetString(68727)
                SQLstring &= ResourceStrings.GetString(114114)
                SQLstring &= ResourceStrings.GetString(114316)
                SQLstring &= ResourceStrings.GetString(114452)
                SQLstring &= ResourceStrings.GetString(97271)

                Dim test3 = ExecuteCommandWithProgress(OldPath, SQLstring, pbProgress)

                ' Whether this table already exists picks the branch: an existing table is
                ' refilled from a local query, while a missing one is created by a command.
                If VALVOBEX.SQLiteEditor.TableExists(OldPath, ResourceStrings.GetString(124218), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName) Then
                    Dim ddt As New System.Data.DataTable

                    ddt = VALVOBEX.SQLiteEditor.ExecuteQuery(OldPath, ResourceStrings.GetString(124239), ResourceStrings.GetString(80070), SystemHelper.ConfigFileName, True)

                    ' This call passes False as the fourth argument, where the two earlier updates
                    ' passed True.
                    opResult = UpdateDatabaseTableWithDataTable(OldPath, ddt, ResourceStrings.GetString(124218), False, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)

                    Try
                        While opResult.IsFinished = False
                            Application.DoEvents()
                            pbProgress.Value = opResult.CurrentProgress
                        End While
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                Else
                    SQLstring = ResourceStrings.GetString(68727)
                    SQLstring &= ResourceStrings.GetString(114575)
                    SQLstring &= ResourceStrings.GetString(114644)
                    SQLstring &= ResourceStrings.GetString(97271)

                    Dim test4 = ExecuteCommandWithProgress(OldPath, SQLstring, pbProgress)

                End If
                ' The progress bar is hidden only on this path; the early returns leave it as it
                ' was.
                pbProgress.Visible = False

            Else
                Return True
            End If
        Else
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shows a marquee, starts the command in the background and waits on IsFinished. It returns
    ''' True when the wait ends normally and False after showing an exception raised during the
    ''' wait; the Finally restores the Blocks style on both paths but leaves the bar visible.
    ''' </summary>
    Friend Function ExecuteCommandWithProgress(ByVal dbPath As String, sqlCommand As String, pbProgress As ProgressBar) As Boolean

        pbProgress.Visible = True
        pbProgress.Style = ProgressBarStyle.Marquee

        Dim cmdResult = ExecuteCommandBackground(dbPath, sqlCommand, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
        Try
            While cmdResult.IsFinished = False
                Application.DoEvents()
            End While
            Return True
        Catch ex As Exception
            Dim msgResult As MsgBoxResult = MsgBox(ex.Message)
            Return False
        Finally
            pbProgress.Style = ProgressBarStyle.Blocks

        End Try

    End Function

#End Region

End Module
End Namespace
