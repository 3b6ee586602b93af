Imports System
Imports System.Data
Imports System.Math
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports C1.C1Zip

Imports System.Text
Imports VALVOBEX.SQLiteEditor
Imports DataTableToSQLite

Namespace Support
Partial Module ApplicationUpdater


    Private Function QueryLogRecords(ByVal studyName As String,
                                     ByVal affairName As String,
                                     ByVal excludedPoints As String,
                                     ByVal progress As ProgressBar) As DataTable
        Dim Sql As String = ""

        If Settings.UseLogMax = True Then
            Sql = Sql & ResourceStrings.GetString(119803)
        Else
            Sql = Sql & ResourceStrings.GetString(119993)
        End If
        Sql = Sql & ResourceStrings.GetString(105693)
        Sql = Sql & ResourceStrings.GetString(105859)
        Sql = Sql & ResourceStrings.GetString(120217)
        Sql = Sql & ResourceStrings.GetString(111709)
        If Not excludedPoints.Trim = "" Then
            Sql = Sql & ResourceStrings.GetString(120459) & excludedPoints.Replace(ResourceStrings.GetString(57362), ResourceStrings.GetString(120502)) & ResourceStrings.GetString(84258)
        Else
            Sql = Sql & ResourceStrings.GetString(106443) & studyName & ResourceStrings.GetString(106482) & affairName & ResourceStrings.GetString(84258)
        End If
        If Settings.UseLogMax = True Then
            Sql = Sql & ResourceStrings.GetString(120507)
        Else
            Sql = Sql & ResourceStrings.GetString(120606)
        End If

        Return QueryWithProgress(Sql, progress)
    End Function
    Private Function QueryFilteredRecords(ByVal studyName As String,
                                          ByVal affairName As String,
                                          ByVal pointList As String,
                                          ByVal progress As ProgressBar) As DataTable

        If Settings.UseLogMax = True Then
            Return QueryMaxLogRecords(studyName,
                                affairName,
                                pointList,
                                progress)
        Else


            Dim Sql As String = ResourceStrings.GetString(120738)
            Sql += ResourceStrings.GetString(106802)
            Sql += ResourceStrings.GetString(105859)
            Sql += ResourceStrings.GetString(120217)
            Sql += ResourceStrings.GetString(120910)
            If Not pointList.Trim = "" Then
                Sql = Sql & ResourceStrings.GetString(120459) & pointList.Replace(ResourceStrings.GetString(57362), ResourceStrings.GetString(120502)) & ResourceStrings.GetString(84258)
            Else
                Sql = Sql & ResourceStrings.GetString(106443) & studyName & ResourceStrings.GetString(106482) & affairName & ResourceStrings.GetString(84258)
            End If
            Sql += ResourceStrings.GetString(107061)
            Return QueryWithProgress(Sql, progress)
        End If
    End Function
    Private Function QueryMaxLogRecords(ByVal studyName As String,
                                        ByVal affairName As String,
                                        ByVal pointList As String,
                                        ByVal progress As ProgressBar) As DataTable
        Dim Sql As String = ""
        Sql += ResourceStrings.GetString(120941)
        Sql += ResourceStrings.GetString(105693)
        Sql += ResourceStrings.GetString(105859)
        Sql += ResourceStrings.GetString(120217)
        Sql += ResourceStrings.GetString(111709)

        If Not pointList.Trim = "" Then
            Sql = Sql & ResourceStrings.GetString(120459) & pointList.Replace(ResourceStrings.GetString(57362), ResourceStrings.GetString(120502)) & ResourceStrings.GetString(84258)
        Else
            Sql = Sql & ResourceStrings.GetString(106443) & studyName & ResourceStrings.GetString(106482) & affairName & ResourceStrings.GetString(84258)
        End If
        Sql += ResourceStrings.GetString(121157)

        Return QueryWithProgress(Sql, progress)

    End Function

    Private Function ImportWaratahDatabase(ByVal sinceDate As String) As Boolean
        Dim result As Boolean

        If IO.File.Exists(Settings.WaratahDbase) Then
            Try
                Dim atable As New DataTable
                Dim adbNormenia As String = Path.Combine(Settings.PathProjet, ResourceStrings.GetString(58466))
                Dim iii As Integer
                'creation de la table qui va recupérer des données sur le Firebird
                '------------------------------------------------------------------
                Using Fbconn As New FirebirdSql.Data.FirebirdClient.FbConnection
                    Fbconn.ConnectionString = ResourceStrings.GetString(107210) & Settings.WaratahDbase & ResourceStrings.GetString(107181)

                    Dim Sql As String = ResourceStrings.GetString(107323) & sinceDate & ResourceStrings.GetString(84258)

                    If File.Exists(adbNormenia) Then
                        Sql = Database_Query_To_ExecuteSQL(ResourceStrings.GetString(107323) & GetLastImportDate(adbNormenia) & ResourceStrings.GetString(57362))
                    Else
                        Sql = Database_Query_To_ExecuteSQL(Sql)
                    End If


                    Using adataAdapter As New FirebirdSql.Data.FirebirdClient.FbDataAdapter(Sql, Fbconn)
                        Dim N As Integer = adataAdapter.Fill(atable)
                    End Using

                End Using
                'End creation de la table qui va recupérer des données sur le Firebird
                '-------------------------------------------------------------------------

                'Maintenant on ajoute cette table dans le fichier sqlite cible
                If atable IsNot Nothing Then
                    If atable.Rows.Count > 0 Then
                        atable.TableName = ResourceStrings.GetString(40021)
                        atable.AcceptChanges()
                        Dim xx As OperationResult = UpdateDatabaseTableWithDataTable(adbNormenia, atable, ResourceStrings.GetString(82402), False, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)
                        Try
                            While (xx.IsFinished = False)
                                Application.DoEvents()
                                iii = xx.CurrentProgress
                            End While
                        Catch ex As Exception
                            Dim sd As MsgBoxResult = MsgBox(ex.Message)
                        End Try

                        Call System.GC.Collect()
                    End If
                End If
                Dim uuuu As Boolean = WriteSyncTimestamp(adbNormenia)


                result = True
            Catch ex As Exception
                Dim sdsd As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                result = False
            End Try
        Else
            If Settings.UseFrench Then
                Dim sdsd As MsgBoxResult = MsgBox(ResourceStrings.GetString(101690) & Settings.WaratahDbase, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                Dim sdsd As MsgBoxResult = MsgBox(ResourceStrings.GetString(119762) & Settings.WaratahDbase, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
            result = False
        End If

        Return result
    End Function
    Private Function CreateSummaryTable(ByVal studyName As String,
                                        ByVal affairName As String,
                                        ByVal pointList As String,
                                        ByVal databasePath As String,
                                        ByVal progress As System.Windows.Forms.ProgressBar) As Boolean
        Dim Sql As String


        Sql = ResourceStrings.GetString(107419)
        ExecuteCommand(databasePath, Sql, ResourceStrings.GetString(80070), SystemHelper.ConfigFileName)


        Sql = ResourceStrings.GetString(68727)
        Sql &= ResourceStrings.GetString(107530)
        Sql &= ResourceStrings.GetString(121297)
        Sql &= ResourceStrings.GetString(107593)
        If Not pointList = "" Then
            Sql = Sql & ResourceStrings.GetString(121416) & pointList.Replace(ResourceStrings.GetString(57362), ResourceStrings.GetString(120502)) & ResourceStrings.GetString(95894)
        Else
            Sql = Sql & ResourceStrings.GetString(107787) & studyName & ResourceStrings.GetString(107838) & affairName & ResourceStrings.GetString(107903)
        End If
        Sql &= ResourceStrings.GetString(81347)
        ExecuteCommandWithProgress(databasePath, Sql, progress)


        Sql = ResourceStrings.GetString(68727)
        Sql &= ResourceStrings.GetString(108128)
        Sql &= ResourceStrings.GetString(108219)
        Sql &= ResourceStrings.GetString(121455)
        Sql &= ResourceStrings.GetString(108326)
        Sql &= ResourceStrings.GetString(107926)
        Sql &= ResourceStrings.GetString(108642)
        Sql &= ResourceStrings.GetString(108870)
        Sql &= ResourceStrings.GetString(108985)
        Sql &= ResourceStrings.GetString(109112)
        Sql &= ResourceStrings.GetString(109231)
        Sql &= ResourceStrings.GetString(81347)

        Try
            Dim ggg As Boolean = ExecuteCommandWithProgress(databasePath, Sql, progress)
            Return ggg
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
    Private Function GetLastUpdateDate(ByVal progress As ProgressBar) As DateTime

        Dim Sql As String = ResourceStrings.GetString(111425)
        Dim Datatable As New DataTable
        Datatable = QueryWithProgress(Sql, progress)

        If Datatable.Rows.Count > 0 Then
            Return Datatable.Rows(0).Item(0)
        Else
            Return Now.ToString(ResourceStrings.GetString(82238))
        End If
    End Function
    Private Function UpdateStatusLabel(ByVal startDate As String,
                                       ByVal endDate As String,
                                       ByVal pointList As String,
                                       ByVal statusLabel As System.Windows.Forms.Label,
                                       ByVal totalLength As Double,
                                       ByVal progress As ProgressBar) As Boolean
        Dim Sql As String

        Sql = ResourceStrings.GetString(112042)
        Sql &= ResourceStrings.GetString(121572)
        Sql &= ResourceStrings.GetString(121754)
        Sql &= ResourceStrings.GetString(111709)
        If Not pointList = "" Then
            Sql = Sql & ResourceStrings.GetString(121843) & pointList.Replace(ResourceStrings.GetString(57362), ResourceStrings.GetString(120502)) & ResourceStrings.GetString(84258)
        Else
            Sql = Sql & ResourceStrings.GetString(106443) & startDate & ResourceStrings.GetString(106482) & endDate & ResourceStrings.GetString(84258)
        End If

        Dim Datatable As New DataTable
        Try
            Datatable = QueryWithProgress(Sql, progress)
            If Datatable.Rows.Count > 0 Then

                If Not IsDBNull(Datatable.Rows(0).Item(ResourceStrings.GetString(83299))) Then
                    Dim Productivite_tronconneuses As Double = Datatable.Rows(0).Item(ResourceStrings.GetString(83299))
                    Dim Name As String = Datatable.Rows(0).Item(ResourceStrings.GetString(111738)).ToString
                    Dim NumOp As String = Datatable.Rows(0).Item(ResourceStrings.GetString(111747)).ToString
                    Dim LibCodeOp As String = Datatable.Rows(0).Item(ResourceStrings.GetString(83294)).ToString
                    Dim DureeT As Double
                    Dim Rendement_horaire_m_h As Double = 0

                    Dim dateDebut As Date = startDate
                    Dim dateFin As Date = endDate
                    Dim DerniereDateReleve As Date = GetLastUpdateDate(progress)
                    If DerniereDateReleve > dateFin Then DerniereDateReleve = dateFin


                    DureeT = System.Math.Round(DerniereDateReleve.Subtract(dateDebut).TotalHours, 2)

                    If Productivite_tronconneuses > 0 AndAlso totalLength > 0 Then
                        Rendement_horaire_m_h = Math.Round((totalLength / Productivite_tronconneuses), 2)
                    End If

                    statusLabel.Text = ResourceStrings.GetString(121886) & Name & ResourceStrings.GetString(121901) & NumOp & ResourceStrings.GetString(83329) & DureeT.ToString & ResourceStrings.GetString(83350)
                    statusLabel.Text &= LibCodeOp & ResourceStrings.GetString(121926) & Rendement_horaire_m_h.ToString & ResourceStrings.GetString(121959) & (Math.Round(((Productivite_tronconneuses / DureeT)), 2) * 100).ToString & ResourceStrings.GetString(111875)
                    Return True

                Else

                    If Settings.UseFrench = True Then
                        MsgBox(ResourceStrings.GetString(111882), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    Else
                        Dim dy As MsgBoxResult = MsgBox(ResourceStrings.GetString(81127), MsgBoxStyle.Information, Settings.NORMENIA_Version)
                    End If
                    statusLabel.Text = ""

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            Datatable = Nothing
            System.GC.Collect()
        End Try

    End Function

End Module
End Namespace
