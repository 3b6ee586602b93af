' Dialog for choosing the current operator from the slash-separated list in Settings.Operateur,
' setting that operator's track colour and choosing where the operator's name is shown. Each
' operator's colour is kept in an Operateur table of a SQLite file at Settings.PathProjet combined
' with ConstNomBDPointage. Load first makes sure that file and its tables exist, then fills the
' combo and up to four quick buttons tinted with each operator's stored colour. Save writes the
' form's choices to Settings and inserts or updates the operator's row. A quick button applies its
' operator straight to Settings and closes the form. The loadingIHM flag keeps the combo's change
' handler silent while Load sets up the controls.
Imports System.Data.SQLite
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class FrmOperateur

    ''' <summary>
    ''' Name last applied by Save or a quick button; it is always copied into
    ''' Settings.OperateurEnCours at the same time.
    ''' </summary>
    Friend _currentOperateur As String
    ''' <summary>
    ''' True only while Load runs, so cboOperateur_SelectedIndexChanged skips its database lookup
    ''' when Load sets the combo; Finally resets it even if Load throws.
    ''' </summary>
    Private loadingIHM As Boolean


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        _currentOperateur = cboOperateur.Text
        Settings.OperateurEnCours = _currentOperateur
        ' "Auto" is stored as an empty TrackColor, and Load turns an empty TrackColor back into
        ' the first Cbocolor entry.
        If Cbocolor.Text <> "Auto" Then
            Settings.TrackColor = Cbocolor.Text

        Else
            Settings.TrackColor = ""
        End If
        Settings.ShowOpeName = ChkSeeOpeName.Checked
        Settings.OpeOnTitle = RadOnBar.Checked
        Settings.OpeOnMap = RadOnMap.Checked
        ' Settings must be assigned before the next call, because UpdateDataBaseOperateur reads
        ' OperateurEnCours and TrackColor from Settings rather than from the controls.
        Settings.Save()
        Dim updated As Boolean = UpdateDataBaseOperateur()
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Upserts the current operator's colour: a select on LibOperateur decides between update and
    ''' insert, since LibOperateur is the primary key and a second insert of the same name would
    ''' fail; a failed select (Nothing) also leads to the insert.
    ''' </summary>
    Private Function UpdateDataBaseOperateur() As Boolean
        Dim AjoutEnreg As Boolean
        ' Names are quoted through EscapeSql, so an operator "A'B" is matched as 'A''B'.
        Dim sqlSelect As String = "Select * from Operateur where LibOperateur='" & EscapeSql(Settings.OperateurEnCours) & "'"
        Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
        Dim data As New DataTable
        data = GetDataFromSqlite(sqlSelect, pathPNDB)
        If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
            sqlSelect = "update operateur set colorTrack='" & EscapeSql(Settings.TrackColor) & "' where LibOperateur='" & EscapeSql(Settings.OperateurEnCours) & "'"
            ExecSQL(pathPNDB, sqlSelect)
        Else
            sqlSelect = "insert into operateur(LibOperateur,ColorTrack) values ('" & EscapeSql(Settings.OperateurEnCours) & "','" & EscapeSql(Settings.TrackColor) & "')"
            Dim inserted As Boolean = ExecSQL(pathPNDB, sqlSelect)
        End If
        Return AjoutEnreg
    End Function

    Private Sub FrmOperateur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            loadingIHM = True
            Me.cboType.Text = Settings.TransfertColor
            Dim k As Boolean
            ' Must run before the quick buttons are built, because ChangeColorButOpe queries the
            ' Operateur table that Fill_ColorPoint creates when it is absent.
            k = Fill_ColorPoint()
            Me.ChkSeeOpeName.Checked = Settings.ShowOpeName
            Me.RadOnBar.Checked = Settings.OpeOnTitle
            Me.RadOnMap.Checked = Settings.OpeOnMap
            Me.ChkSeeOpeName.Checked = Settings.ShowOpeName
            Dim idb As Integer = 0
            Dim ope As String = Settings.Operateur
            ' Leading or doubled slashes give empty entries, e.g. "/A//B" splits to "", "A", "",
            ' "B"; empties are skipped and do not advance idb, so A goes to ButOpe1 and B to
            ' ButOpe2, and a fifth or later name reaches only the combo.
            Dim tb() As String = Split(ope, "/")

            Me.cboOperateur.Items.Clear()
            For Each v As String In tb
                If v <> "" Then
                    Me.cboOperateur.Items.Add(v)
                    Select Case idb
                        Case 0
                            Me.ButOpe1.Text = v
                            Me.ButOpe1.Enabled = True
                            ' Besides tinting the button, ChangeColorButOpe writes that operator's
                            ' colour into Cbocolor; the lines after the loop replace it with the
                            ' current operator's colour.
                            k = ChangeColorButOpe(ButOpe1)
                        Case 1
                            Me.ButOpe2.Text = v
                            Me.ButOpe2.Enabled = True
                            k = ChangeColorButOpe(ButOpe2)
                        Case 2
                            Me.ButOpe3.Text = v
                            Me.ButOpe3.Enabled = True
                            k = ChangeColorButOpe(ButOpe3)
                        Case 3
                            Me.ButOpe4.Text = v
                            Me.ButOpe4.Enabled = True
                            k = ChangeColorButOpe(ButOpe4)
                    End Select
                End If
                If v <> "" Then
                    idb += 1
                End If

            Next
            ' A current operator missing from the list leaves SelectedIndex at -1, so the first
            ' entry is chosen; with an empty list, setting index 0 throws and the rest of Load is
            ' skipped by the empty Catch.
            Me.cboOperateur.Text = Settings.OperateurEnCours
            If Me.cboOperateur.SelectedIndex < 0 Then
                Me.cboOperateur.SelectedIndex = 0
            End If
            If Settings.TrackColor = "" Then
                Me.Cbocolor.SelectedIndex = 0
            Else
                Me.Cbocolor.Text = Settings.TrackColor
            End If

            ' When the current operator has a row, its stored colour replaces the TrackColor value
            ' set just above.
            Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
            Dim sqlSelect = "Select * from Operateur where LibOperateur='" & EscapeSql(Settings.OperateurEnCours) & "'"
            Dim data As New DataTable
            data = GetDataFromSqlite(sqlSelect, pathPNDB)
            Dim value As String = ""
            If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
                value = data.Rows(0)("colorTrack").ToString
                Me.Cbocolor.Text = value
            End If
        Catch ex As Exception

        Finally
            ' Runs on success and on failure, so the combo's change handler is active once the
            ' form is shown.
            loadingIHM = False
        End Try
    End Sub
    ''' <summary>
    ''' Reads the button operator's colorTrack, also puts it in Cbocolor, and maps it
    ''' case-insensitively to a BackColor with a contrasting ForeColor; "Auto", an empty value or
    ''' any unlisted name leaves the button's colours unchanged.
    ''' </summary>
    Private Function ChangeColorButOpe(ByVal bu As Button) As Boolean
        Dim pathPNDB As String
        Dim value As String = ""
        Dim sqlSelect As String
        Dim colorName As String = ""
        Dim data As New DataTable

        sqlSelect = "Select * from Operateur where LibOperateur='" & EscapeSql(bu.Text) & "'"
        pathPNDB = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
        data = GetDataFromSqlite(sqlSelect, pathPNDB)

        If data IsNot Nothing AndAlso data.Rows.Count > 0 Then
            value = data.Rows(0)("colorTrack").ToString
            Me.Cbocolor.Text = value
        End If

        ' Both sides are uppercased, so a stored "brown" matches "Brown".ToUpper, i.e. "BROWN";
        ' DARKGRAY is drawn with Color.Gray.
        colorName = value.ToUpper
        Select Case True
            Case colorName = "BLUE".ToUpper
                bu.BackColor = Color.Blue
                bu.ForeColor = Color.White
            Case colorName = "DARKBLUE".ToUpper
                bu.BackColor = Color.DarkBlue
                bu.ForeColor = Color.White
            Case colorName = "Brown".ToUpper
                bu.BackColor = Color.Brown
                bu.ForeColor = Color.White
            Case colorName = "DARKGRAY".ToUpper
                bu.BackColor = Color.Gray
                bu.ForeColor = Color.Black
            Case colorName = "YELLOW".ToUpper
                bu.BackColor = Color.Yellow
                bu.ForeColor = Color.Black
            Case colorName = "Black".ToUpper
                bu.BackColor = Color.Black
                bu.ForeColor = Color.White
            Case colorName = "Pink".ToUpper
                bu.BackColor = Color.Pink
                bu.ForeColor = Color.Black
            Case colorName = "Red".ToUpper
                bu.BackColor = Color.Red
                bu.ForeColor = Color.White
            Case colorName = "GREEN".ToUpper
                bu.BackColor = Color.Green
                bu.ForeColor = Color.White
        End Select

    End Function
    ''' <summary>
    ''' Creates the database file and both tables when the file is missing; otherwise
    ''' TestNStructureBD checks the schema. The missing-file branch returns True whatever the table
    ''' creation reported.
    ''' </summary>
    Private Function Fill_ColorPoint() As Boolean
        Try
            Dim resu As Boolean = True
            Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
            If Not System.IO.File.Exists(pathPNDB) Then
                SQLiteConnection.CreateFile(pathPNDB)
                resu = CreateTableColorPoint()
                Return True
            End If

            resu = TestNStructureBD(pathPNDB)
            Return resu
        Catch ex As Exception
            ' Any exception in file creation or the schema check shows a fixed message and returns
            ' False; Load ignores the result.
            Dim result As MsgBoxResult = MsgBox("FILL", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Lists the tables through the connection's "TABLES" schema and creates the tables when
    ''' "colorpoint" is not among them; failures are reported in French or English according to
    ''' Settings.UseFrench.
    ''' </summary>
    Private Function TestNStructureBD(ByVal nameBD As String) As Boolean
        Dim TableList As New ArrayList
        Dim ColumnList As New ArrayList
        Try
            Dim table_catalogue As DataTable
            Dim constring As String = "Data Source= " & nameBD
            Dim connection As New SQLiteConnection
            connection.ConnectionString = constring
            If connection.State = ConnectionState.Closed Then
                connection.Open()
            End If
            table_catalogue = connection.GetSchema("TABLES")
            For Each row As DataRow In table_catalogue.Rows ' parcours de la liste des tables

                TableList.Add(row("TABLE_NAME"))

            Next
            ' ArrayList.IndexOf compares names exactly, case included; finding colorpoint is taken
            ' to mean both tables exist, since CreateTableColorPoint makes them together.
            If TableList.IndexOf("colorpoint") > -1 Then
                Return True
            End If

            Dim azz As Boolean = CreateTableColorPoint()

        Catch ex As Exception

            If Settings.UseFrench Then
                Dim result As MsgBoxResult = MsgBox("Erreur la table COLORPOINT n'existe pas erreur: " & nameBD & ex.Message, MsgBoxStyle.Critical, "")
            Else
                Dim result As MsgBoxResult = MsgBox("Error the table ColorPoint not exist: " & nameBD & ex.Message, MsgBoxStyle.Critical, "")
            End If

        Finally
            GC.Collect()
        End Try

    End Function
    ''' <summary>
    ''' Builds the colorpoint table and then, only if absent, the Operateur table, one ExecSQL each;
    ''' it returns True whatever those calls report.
    ''' </summary>
    Private Function CreateTableColorPoint() As Boolean
        Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
        Dim k As Boolean
        If Not System.IO.File.Exists(pathPNDB) Then
            SQLiteConnection.CreateFile(pathPNDB)
        End If

        Dim sqlCreatetable As String
        sqlCreatetable = ""
        ' With StructSQLColorPoint the statement reads CREATE TABLE "colorpoint" ("Name
        ' Colorpoint" TEXT NOT NULL ,PRIMARY KEY ("Name Colorpoint")); with no IF NOT EXISTS it
        ' would fail on a file that already has the table.
        sqlCreatetable += "CREATE  TABLE  ""colorpoint"" ("
        sqlCreatetable += StructSQLColorPoint()
        sqlCreatetable += ")"

        k = ExecSQL(pathPNDB, sqlCreatetable)
        k = ExecSQL(pathPNDB, "CREATE TABLE IF NOT EXISTS Operateur (LibOperateur TEXT NOT NULL PRIMARY KEY, ColorTrack TEXT)")
        Return True

    End Function
    ''' <summary>
    ''' Runs one statement on its own connection, which the Using blocks dispose; any error is shown
    ''' in a message box and gives False, and the affected-row count is not used.
    ''' </summary>
    Private Function ExecSQL(ByVal nameBD As String, ByVal sqlquery As String) As Boolean
        Dim okQuery As Integer
        Dim constring As String = "Data Source= " & nameBD

        Try
            Using conn As New SQLite.SQLiteConnection
                conn.ConnectionString = constring
                Using cmd As New SQLiteCommand(sqlquery)

                    cmd.Connection = conn
                    If conn.State = ConnectionState.Closed Then

                        conn.Open()
                    End If

                    okQuery = cmd.ExecuteNonQuery()

                    cmd.Connection.Close()

                End Using

            End Using
            Return True
        Catch ex As Exception
            Dim result As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Closes without writing Settings or the database.
    ''' </summary>
    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
        GC.Collect()
    End Sub


    Private Sub ChkSeeOpeName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSeeOpeName.CheckedChanged
        ' Also fires when Load sets Checked, so GroupBox2 starts enabled or disabled to match the
        ' saved setting.
        Me.GroupBox2.Enabled = Me.ChkSeeOpeName.Checked
    End Sub

    ''' <summary>
    ''' Adds a typed name to Settings.Operateur and selects it; an empty or cancelled InputBox
    ''' (which returns "") exits. Example: "A/B" plus "C" gives "A/B/C"; if the setting was empty it
    ''' becomes "/C", whose leading empty entry Load skips. The quick buttons stay as they are until
    ''' the form is reopened.
    ''' </summary>
    Private Sub ButAddOpe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddOpe.Click
        Try
            Dim pm As String = InputBox(LocalizedStrings.ajouterElementListe, LocalizedStrings.ajouterElementListe)
            If pm.Trim = "" Then Exit Sub
            Dim ListeOperateur As New ArrayList
            Dim ope As String = Settings.Operateur
            Dim tb() As String = Split(ope, "/")
            For Each v As String In tb
                ListeOperateur.Add(v)
            Next
            ' Reads as "not found": the name is added only when no exact, case-sensitive match
            ' exists.
            If Not ListeOperateur.IndexOf(pm) <> -1 Then
                ope += "/" & pm
                Settings.Operateur = ope
                Settings.Save()
                Me.cboOperateur.Items.Clear()
                tb = Split(ope, "/")
                For Each v As String In tb
                    ' Unlike Load, this rebuild adds every split entry, empty ones included.
                    Dim i As Integer = Me.cboOperateur.Items.Add(v)
                Next
                Me.cboOperateur.Text = pm
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected operator from the combo and from Settings.Operateur after a Yes; with
    ''' one item or none it does nothing, so the list never becomes empty. The operator's database
    ''' row is not removed.
    ''' </summary>
    Private Sub ButDelOpe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelOpe.Click
        If Me.cboOperateur.Items.Count <= 1 Then Exit Sub
        Dim rep As MsgBoxResult
        rep = MsgBox(LocalizedStrings.supprimerElement & Me.cboOperateur.Text, MsgBoxStyle.YesNo, "")
        If rep = MsgBoxResult.Yes Then
            Dim ope As String = Settings.Operateur
            Dim tb() As String = Split(ope, "/")
            Dim listeOperateur As New ArrayList
            For Each v As String In tb
                Dim i As Integer = listeOperateur.Add(v)
            Next
            ' Removed by name, as the combo leaves out the empty entries of Settings.Operateur.
            listeOperateur.Remove(Me.cboOperateur.Text)
            Me.cboOperateur.Items.Remove(Me.cboOperateur.Text)
            ' Setting the index here fires SelectedIndexChanged, which now runs its lookup because
            ' loadingIHM is False and shows the new first operator's colour.
            If Me.cboOperateur.Items.Count > 0 Then
                Me.cboOperateur.SelectedIndex = 0
            End If
            ope = ""
            ' Joins with "/" between entries but not after the last, so "A/B/C" without B becomes
            ' "A/C".
            For i As Integer = 0 To listeOperateur.Count - 1
                If i < listeOperateur.Count - 1 Then
                    ope += listeOperateur.Item(i) + "/"
                Else
                    ope += listeOperateur.Item(i)
                End If
            Next
            Settings.Operateur = ope
            Settings.Save()
        End If

    End Sub

    ''' <summary>
    ''' The column name holds a space, so it is written as a double-quoted identifier.
    ''' </summary>
    Private Function StructSQLColorPoint() As String

        Dim sqlquery As String = """Name Colorpoint"" TEXT NOT NULL ,"
        sqlquery += "PRIMARY KEY  ("
        sqlquery += """Name Colorpoint"""
        sqlquery += ")"
        Return sqlquery
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' On any query failure this returns Nothing. A file that SQLite does not read as a database
    ''' is deleted; Fill_ColorPoint recreates it on the next Load.
    ''' </summary>
    Private Function GetDataFromSqlite(ByVal sql As String, ByVal nameBD As String) As DataTable
        ' Declared outside the Try so both Catch and Finally can dispose it; the adapter opens and
        ' closes its own connection during Fill.
        Dim data_adapt As SQLiteDataAdapter = Nothing
        Try
            Dim constring As String = "Data Source= " & nameBD
            Dim data As New DataTable
            data_adapt = New SQLiteDataAdapter(sql, constring)
            Dim nr As Integer = data_adapt.Fill(data)

            Return data

        Catch ex As Exception
            data_adapt.Dispose()
            GC.Collect()
            If IsUnreadableDatabase(ex) Then File.Delete(nameBD)
            MsgBox(ex.Message & vbCrLf & "-- BadbaseFile" & vbCrLf & nameBD, MsgBoxStyle.Critical, "")
            Return Nothing
        Finally
            ' Also runs after the Return in the Try, so the adapter is disposed on success as
            ' well.
            If Not data_adapt Is Nothing Then
                data_adapt.Dispose()
                GC.Collect()
            End If

        End Try

    End Function


    ''' <summary>
    ''' After Load, shows the chosen operator's stored colour in Cbocolor without touching Settings;
    ''' no row or a failed query leaves Cbocolor as it was.
    ''' </summary>
    Private Sub cboOperateur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOperateur.SelectedIndexChanged
        If Not Me.loadingIHM Then
            If cboOperateur.Text <> "" Then
                Dim dt As New DataTable
                Dim sqlquery As String = "Select * from Operateur where LibOperateur='" & EscapeSql(cboOperateur.Text) & "'"
                Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
                dt = GetDataFromSqlite(sqlquery, pathPNDB)
                Dim value As String = ""
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    value = dt.Rows(0)("colorTrack").ToString
                    Me.Cbocolor.Text = value
                End If
            End If



        End If
    End Sub
    ''' <summary>
    ''' Quick-button path: reads the operator's colour, applies operator, colour and display options
    ''' to Settings like btnSave, offers a statistics reset, saves and closes. Unlike btnSave it
    ''' never writes the Operateur table, and an empty button text returns False with nothing
    ''' changed.
    ''' </summary>
    Private Function FillOpeColor(ByVal nameOpe As Button) As Boolean
        Dim sqlquery As String
        Dim dt As New DataTable
        Dim value As String = ""
        If nameOpe.Text <> "" Then
            sqlquery = "Select * from Operateur where LibOperateur='" & EscapeSql(nameOpe.Text) & "'"
            Dim pathPNDB As String = System.IO.Path.Combine(Settings.PathProjet, ConstNomBDPointage)
            dt = GetDataFromSqlite(sqlquery, pathPNDB)
            value = ""
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                value = dt.Rows(0)("colorTrack").ToString
                Me.Cbocolor.Text = value
            End If


        Else
            If nameOpe.Text = "" Then
                Return False
            Else
                If Settings.UseFrench Then
                    MsgBox("Pas d'operateur donc pas de couleur pour: " & nameOpe.Text, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                Else
                    Dim result As MsgBoxResult = MsgBox("No operator then no color for: " & nameOpe.Text, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                End If

                Return False
            End If

        End If

        _currentOperateur = nameOpe.Text
        Settings.OperateurEnCours = _currentOperateur
        ' An operator with no row leaves value empty, so TrackColor is cleared just as for "Auto".
        If value <> "Auto" Then
            Settings.TrackColor = value

        Else
            Settings.TrackColor = ""
        End If

        Settings.ShowOpeName = Me.ChkSeeOpeName.Checked
        Settings.OpeOnTitle = Me.RadOnBar.Checked
        Settings.OpeOnMap = Me.RadOnMap.Checked

        ' When StatFromHead is set, a Yes moves DateStatH to the present moment so the current
        ' operator's statistics count from now.
        If Settings.StatFromHead Then
            Dim mess = "Voulez-vous posi´tionner la remise `a zero des statistiques de l op´erateur courant"
            If Not Settings.UseFrench Then mess = "Do you want to set Current Operator statistic  from beginning i.e. today?"
            If MsgBox(mess, MsgBoxStyle.YesNo, Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
                Settings.DateStatH = Now
                Settings.Save()
            End If
        End If
        ' Saved again here so the operator and colour are stored even when the statistics prompt
        ' is skipped or answered No.
        Settings.Save()
        Me.Close()
        GC.Collect()

        Return True
    End Function
    ''' <summary>
    ''' The four handlers differ only in the button passed to FillOpeColor; its result is not used.
    ''' </summary>
    Private Sub ButOpe1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpe1.Click
        Dim k As Boolean = FillOpeColor(ButOpe1)
    End Sub

    Private Sub ButOpe2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpe2.Click
        FillOpeColor(ButOpe2)
    End Sub

    Private Sub ButOpe3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpe3.Click
        Dim k As Boolean = FillOpeColor(ButOpe3)
    End Sub

    Private Sub ButOpe4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOpe4.Click
        Dim k As Boolean = FillOpeColor(ButOpe4)
    End Sub

    ''' <summary>
    ''' Stores only the transfer colour from cboType and closes, leaving the operator settings
    ''' untouched.
    ''' </summary>
    Private Sub ButSave_Send_color_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSave_Send_color.Click
        Settings.TransfertColor = Me.cboType.Text

        Settings.Save()
        Me.Close()
        GC.Collect()
    End Sub
End Class
End Namespace
