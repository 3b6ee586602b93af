' Lets the user pick, import and auto-open map projects, each of which is a folder under
' Settings.PathProjet holding an .mxd document. On load, the combo box lists those folders, and a
' grid is filled by recursively scanning removable drives for .mxd files. Grid rows whose parent
' folder name already exists in the repository are highlighted instead of getting a checkbox.
' Importing, from a file dialog or from checked grid rows, copies the source folder into the
' repository and renames its first .mxd to the project name. Opening saves the choices to Settings
' and registers or removes a logon shortcut or scheduled task; callers read ProjectName and
' Annuler after the form closes.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports Shell32
Imports Microsoft.Win32.TaskScheduler
Imports Support
Namespace NORMENIA
Public Class FrmOpenMap
    ''' <summary>
    ''' The ANSI Win32 call takes a root path with a trailing backslash, such as "E:\", and returns
    ''' one of the drive type codes declared below.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer
    ''' <summary>
    ''' Win32 drive type codes: 2 removable, 3 fixed, 4 remote, 5 CD-ROM, 6 RAM disk. Only the
    ''' removable code drives the scans below.
    ''' </summary>
    Private Const driveFixed As Int16 = 3
    Private Const driveCDRom As Int16 = 5
    Private Const driveHardDisk As Int16 = 3
    Private Const driveRamDisk As Int16 = 6
    Private Const driveRemote As Int16 = 4
    Private Const driveRemovable As Int16 = 2
    ''' <summary>
    ''' Full paths of the .mxd files found on removable drives. It is replaced by a new list on each
    ''' search and filled by AddFiles during the recursive scan.
    ''' </summary>
    Dim mylistProjects As New ArrayList
    Dim mAnnuler As Boolean = False
    ''' <summary>
    ''' Check state applied to new grid rows and by ButSelect. ButSelect flips it after each use, so
    ''' a later search also uses the flipped state.
    ''' </summary>
    Dim _Checksate As CheckEnum = CheckEnum.Checked
    ''' <summary>
    ''' True only when the form was closed through the cancel button; the open button leaves it
    ''' False.
    ''' </summary>
    ReadOnly Property Annuler() As Boolean
        Get
            Return mAnnuler
        End Get
    End Property

    ''' <summary>
    ''' Set from the combo box text only when the open button passes its selection check.
    ''' </summary>
    Private mProjectName As String
    ReadOnly Property ProjectName() As String
        Get
            Return mProjectName
        End Get
    End Property


#Region "Method as"

    Private Sub FrmOpenMap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registers the orange style that CeffectBoxItemProject applies to drives' projects
        ' already present in the repository.
        Dim cs As CellStyle = Me.GrdProjet.Styles.Add("Selected")
        cs.BackColor = Color.Orange

        'Cree le folder '
        If Not System.IO.Directory.Exists(Settings.PathProjet) Then
            Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(Settings.PathProjet)
        End If

        ' Only repository subfolders that contain at least one .mxd file become selectable
        ' projects; empty folders are skipped.
        For Each pFolder As String In IO.Directory.GetDirectories(Settings.PathProjet)

            Dim sProject As String = Path.GetFileName(pFolder)
            Dim files() As String = System.IO.Directory.GetFiles(pFolder, "*.MXD")
            If files.Count > 0 Then
                Dim Indice As Integer = cboProjets.Items.Add(sProject)
            End If
        Next
        ' Selection order matters: the first item is selected, then an item whose lowercased name
        ' equals Settings.defaultProject, and finally the text is overwritten with
        ' Settings.LastOpen.
        If cboProjets.Items.Count > 0 Then cboProjets.SelectedIndex = 0
        For Each proj As String In cboProjets.Items
            If proj.ToLower = Settings.defaultProject Then
                cboProjets.SelectedItem = proj
                Exit For
            End If
        Next
        cboProjets.Text = Settings.LastOpen
        chkProjetParDefault.Checked = Settings.addShortC
        ChkStarGPS.Checked = Settings.StratGPSAuto
        ' Passing True suppresses the "no removable drive" message on load; the search button
        ' passes False so the user sees it.
        Call CeffectBoxItemProject(True)
    End Sub
    Private Sub btnAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        mAnnuler = True
        Me.Close()
    End Sub
    Private Sub btnOuvrir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOuvrir.Click

        ' An index of -1 means nothing is selected in the list, so the form stays open and nothing
        ' is saved.
        If cboProjets.SelectedIndex = -1 Then
            MsgBox(LocalizedStrings.choisirProjet, MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Exit Sub
        End If
        mProjectName = cboProjets.Text
        Settings.defaultProject = mProjectName
        Settings.LastOpen = cboProjets.Text
        Settings.addShortC = Me.chkProjetParDefault.Checked
        Settings.StratGPSAuto = ChkStarGPS.Checked
        ' Settings are saved before the shortcut or task work, so they persist even if that work
        ' throws.
        Settings.Save()
        If chkProjetParDefault.Checked Then
            Try
                ' The target is built as Logger.PathLogger\name\name.mxd, for example
                ' ...\Site\Site.mxd for project "Site".
                Dim strProjectPath As String = System.IO.Path.Combine(Logger.PathLogger & "\" & mProjectName, mProjectName + ".mxd")
                ' getOSVersionName decides the mechanism: True uses a .lnk shortcut in the
                ' Programs subfolder, False registers a scheduled task at logon.
                If getOSVersionName() Then
                    Dim strLinkPath = Link.AppShortcut.AddLnkShortcut(Application.ProductName, _
                                                    strProjectPath, "", "", "", "", 0, ProcessWindowStyle.Maximized, _
                                                    IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Programs, _
                                                    Settings.ProjectsRepshortcut), "")
                Else
                    CreateTaskOpenAtLogon(strProjectPath)
                End If
            Catch ex As Exception
                Dim ret = MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            End Try
        Else
            ' Unticking the option removes the logon task on every system; shortcuts are only
            ' searched for where getOSVersionName returns True.
            Dim fok As Boolean = DeleteTask()
            If getOSVersionName() Then
                Try
                    DeleteLnkOpenAtLogon()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                End Try
            End If
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True only for Win32NT with version 5.1 or 5.2. Every other major or minor number,
    ''' and the WinCE and Unix platforms, falls through to False.
    ''' </summary>
    Private Function getOSVersionName() As Boolean
        getOSVersionName = False
        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        Return False
                    Case 4
                        Return False
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return False
                            Case 1
                                Return True
                            Case 2
                                Return True
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                Return False
                            Case 1
                                Return False
                            Case 2
                                Return False
                            Case 3
                                Return False
                        End Select
                End Select
            Case PlatformID.WinCE
                Return False
            Case PlatformID.Unix
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Registers a task named OpenAtLogonPrjName in the root folder that runs this executable with
    ''' the project path as its argument at each logon, at the highest run level and regardless of
    ''' battery state. Any failure is shown in a message box rather than raised.
    ''' </summary>
    Private Function CreateTaskOpenAtLogon(ByVal cProjetPath As String) As Boolean
        Try
            Using ts As New Microsoft.Win32.TaskScheduler.TaskService()
                Dim task = ts.NewTask()
                task.RegistrationInfo.Description = "Open " & Application.ProductName & " at Logon"

                Dim logontrigger = task.Triggers.Add(New LogonTrigger())

                task.Principal.RunLevel = TaskRunLevel.Highest
                task.Settings.DisallowStartIfOnBatteries = False
                task.Settings.StopIfGoingOnBatteries = False
                Dim action = task.Actions.Add(New ExecAction(Application.ExecutablePath, cProjetPath, Nothing))

                ts.RootFolder.RegisterTaskDefinition(OpenAtLogonPrjName, task)
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)

        End Try

    End Function
    ''' <summary>
    ''' Looks the task up by name across all folders and deletes it by name from the root folder. A
    ''' missing task or any exception is silently ignored.
    ''' </summary>
    Private Function DeleteTask() As Boolean
        Try
            Using ts = New TaskService()
                Dim task As Microsoft.Win32.TaskScheduler.Task = ts.FindTask(OpenAtLogonPrjName, True)
                If task Is Nothing Then
                Else
                    ts.RootFolder.DeleteTask(task.Name, True)
                End If
            End Using
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Walks the shortcut files in the Programs subfolder, resolves each through the Shell
    ''' namespace and deletes those whose target path ends in lowercase ".mxd". Deletion failures
    ''' are ignored so the remaining files are still checked.
    ''' </summary>
    Private Sub DeleteLnkOpenAtLogon()

        Dim sFolder As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Programs, Settings.ProjectsRepshortcut)
        Dim shell As New Shell32.Shell
        ' Get the folder.
        Dim folder As Folder = shell.NameSpace(sFolder)
        For Each sFileName As String In Directory.GetFiles(sFolder)
            ' The extension check lowercases the file name, so ShortCExtention must match the
            ' lowercase form.
            If Not sFileName.ToLower.EndsWith(ShortCExtention) Then Continue For
            Dim link As Shell32.FolderItem = folder.Items.Item(System.IO.Path.GetFileNameWithoutExtension(sFileName) + ShortCExtention)
            ' Get the link object for that item.
            Dim sl As Shell32.ShellLinkObject = link.GetLink
            If CType(sl, Shell32.IShellLinkDual2).Target.Path.EndsWith(".mxd") Then
                Try
                    System.IO.File.Delete(sFileName)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub
    Private Sub BouImporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImporter.Click
        Using OFD1 As New OpenFileDialog
            OFD1.Filter = "MXD(*.MXD)|*.mxd|" & _
                          "SHP(*.SHP)|*.shp|" & _
                          "All File(*.*)|*.*"
            If OFD1.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' The project name is the name of the folder holding the chosen file, so the whole
            ' folder, not just the file, becomes the project.
            Dim RootProjet As String = IO.Path.GetDirectoryName(OFD1.FileName)
            Dim nameProject As String = Path.GetFileName(RootProjet)
            Dim NewPath As String
            ' The file sits at a drive root, where GetFileName returns "". The .mxd, i.units and
            ' spref.txt are moved into a new folder named after the file. The source drive is
            ' changed, and a companion file that is absent is not moved.
            If nameProject = "" Then
                nameProject = Path.GetFileNameWithoutExtension(OFD1.FileName)
                NewPath = IO.Path.Combine(RootProjet, nameProject)
                Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(NewPath)
                Dim FileName As String = Path.GetFileName(OFD1.FileName)
                File.Move(Path.Combine(RootProjet, FileName), Path.Combine(NewPath, FileName))
                If File.Exists(Path.Combine(RootProjet, "i.units")) Then File.Move(Path.Combine(RootProjet, "i.units"), Path.Combine(NewPath, "i.units"))
                If File.Exists(Path.Combine(RootProjet, "spref.txt")) Then File.Move(Path.Combine(RootProjet, "spref.txt"), Path.Combine(NewPath, "spref.txt"))
                RootProjet = IO.Path.Combine(RootProjet, nameProject)
            End If
            ' Both branches above leave nameProject equal to the last segment of RootProjet, so
            ' this test and the loop test check the same folder.
            If Directory.Exists(Path.Combine(Settings.PathProjet, Path.GetFileName(RootProjet))) Then
                Dim Rep As MsgBoxResult = MsgBox(LocalizedStrings.projetMemeNonExisteNouveauNomRenommer, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                ' Proposes the first free numeric suffix: if "Site" and "Site1" exist, the box
                ' offers "Site2". The loop repeats until the typed name is free. Cancel or an
                ' empty answer returns "" and abandons the import.
                While Directory.Exists(Path.Combine(Settings.PathProjet, nameProject))

                    Dim inc As Int32 = 1
                    While Directory.Exists(Path.Combine(Settings.PathProjet, nameProject & inc.ToString))
                        inc += 1
                    End While
                    nameProject = InputBox(LocalizedStrings.nouveauNomProjet, Settings.NORMENIA_Version, nameProject & inc.ToString)

                    If nameProject = "" Then Exit Sub
                End While
            End If
            Dim folderProjet As String = Path.Combine(Settings.PathProjet, nameProject)

            ' Copies the whole source folder, leaving the original in place.
            My.Computer.FileSystem.CopyDirectory(RootProjet, folderProjet)
            Dim pMxd() = System.IO.Directory.GetFiles(folderProjet, "*.mxd")
            ' The loop exits after the first file, so only the first .mxd returned is renamed to
            ' nameProject.mxd. A rename failure, for example when that name is already taken, is
            ' ignored.
            For Each mxd In pMxd
                If Path.GetFileNameWithoutExtension(mxd) <> nameProject Then
                    Dim pDir As String = Path.GetDirectoryName(mxd)
                    Dim p As String = nameProject & ".mxd"
                    Try
                        My.Computer.FileSystem.RenameFile(mxd, p)

                    Catch ex As Exception
                    End Try
                End If
                Exit For
            Next

            ' The new project is added to the combo box and selected so the user can open it
            ' immediately.
            cboProjets.Items.Add(nameProject)
            cboProjets.SelectedItem = nameProject
        End Using
    End Sub
    ''' <summary>
    ''' Scans letters B through Z and collects each root whose type is removable, formatted as "E:".
    ''' The message appears only when none are found and OnlyFix is False.
    ''' </summary>
    Private Function ListeOfDrive(ByVal OnlyFix As Boolean) As ArrayList
        Dim Retour As New ArrayList
        Dim result As Integer
        Dim k As Int16 = Asc("B")
        Dim letter As String = Chr(k) & ":\"
        result = GetDriveType(letter)
        Do While k < Asc("Z") + 1

            letter = Chr(k) & ":\"
            result = GetDriveType(letter)

            If result = driveRemovable Then
                Retour.Add(CleanLetter(Chr(k) & ":"))
            End If
            k += 1
        Loop

        ' After the loop k always equals Asc("Z") + 1, so only the empty-result part of this test
        ' decides.
        If k = Asc("Z") + 1 And Retour.Count <= 0 Then
            If OnlyFix = False Then
                If Settings.UseFrench = True Then
                    Dim Rep As MsgBoxResult = MsgBox(PasDeClePublier, MsgBoxStyle.Information, "Empty floppy drive A:")
                Else
                    MsgBox("No publish running in USB", MsgBoxStyle.Information, "Empty floppy drive A:")
                End If
            End If
        End If
        Return Retour
    End Function
    Private Function CleanLetter(ByVal pLetter As String) As String
        Return pLetter
    End Function
    ''' <summary>
    ''' Returns the first removable drive, as "E:", for which ProjectFileExists reports True, or ""
    ''' when none does. An exception is shown and the function then returns Nothing.
    ''' </summary>
    Private Function UsbProjectfind() As String
        Try
            Dim result As Integer
            Dim k As Int16 = Asc("B")
            Dim letter As String = Chr(k) & ":\"
            result = GetDriveType(letter)
            Do While k < Asc("Z") + 1
                letter = Chr(k) & ":\"
                result = GetDriveType(letter)

                If result = 2 Then
                    If ProjectFileExists(Chr(k) & ":") Then
                        Return Chr(k) & ":"
                    End If
                End If
                k += 1
            Loop
            Return ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Settings.NORMENIA_Version)
        End Try
    End Function
    ''' <summary>
    ''' Reports whether File.Exists finds a file at the given path string.
    ''' </summary>
    Private Function ProjectFileExists(ByVal pDrive As String) As String
        Dim sProjectFile As String = pDrive + ""
        If Not System.IO.File.Exists(pDrive + "") Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads an XML file into a new DataSet, inferring the schema, and returns Nothing if the file
    ''' is missing or cannot be parsed.
    ''' </summary>
    Public Function GetNavComData(ByVal pFileName As String) As System.Data.DataSet
        Dim dsRetour As New System.Data.DataSet
        Try
            Dim reader As System.Data.XmlReadMode = dsRetour.ReadXml(pFileName)
            Return dsRetour
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Keeps only the first character and appends a colon, for example "E:\Data" becomes "E:".
    ''' </summary>
    Private Function CleanDrive(ByVal pDrive As String) As String
        Return Mid(pDrive, 1, 1) + ":"
    End Function

    Private Sub ButSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSearch.Click
        Dim pRet As Boolean = CeffectBoxItemProject(False)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch. It clears the project list and keeps only the header row,
    ''' scans each removable drive recursively, then adds one row per .mxd path found. The return
    ''' value is never assigned, so callers get False.
    ''' </summary>
    Private Function CeffectBoxItemProject(ByVal UpdatGPS As Boolean) As Boolean


        Dim ListeDrives As New ArrayList
        mylistProjects = New ArrayList


        ListeDrives = ListeOfDrive(UpdatGPS)

        ' Row 0 is the fixed header, so project k appears at grid row k + 1.
        GrdProjet.Rows.Count = 1
        For k As Integer = 0 To ListeDrives.Count - 1
            Dim dir As DirectoryInfo = Nothing
            Try
                ' Drive letters reported as removable can have no media; Directory.Exists is False
                ' then, and the drive is skipped.
                If Directory.Exists(ListeDrives(k)) Then
                    dir = New DirectoryInfo(ListeDrives(k))
                End If
            Catch ex As Exception
                Continue For
            End Try
            If dir IsNot Nothing Then ShowDir(dir)
        Next
        Dim ListmapFolder As New ArrayList
        ListmapFolder = GetCibleFolder()
        For k As Integer = 0 To mylistProjects.Count - 1
            Dim box1 As Row = GrdProjet.Rows.Add
            GrdProjet(k + 1, GrdPrjName) = mylistProjects(k)
            ' Projects not yet in the repository get a checkbox in column 2 so they can be
            ' imported. Existing ones get the orange style in column 1 and no checkbox.
            If Not InListMap(ListmapFolder, mylistProjects(k).ToString) Then
                GrdProjet.SetCellCheck(k + 1, 2, _Checksate)
            Else
                GrdProjet.SetCellStyle(k + 1, 1, "Selected")
            End If
        Next

        GrdProjet.Row = 0
        GrdProjet.Col = 0

    End Function


    ''' <summary>
    ''' Compares the .mxd's parent folder name, uppercased, with the uppercased repository folder
    ''' names. For example, "E:\Survey\Survey.mxd" yields "SURVEY", which matches a repository
    ''' folder "Survey".
    ''' </summary>
    Private Function InListMap(ByVal pListmapFolder As ArrayList, ByVal pNameFolderToCeff As String) As Boolean
        Dim pList As String = Path.GetFileName(Path.GetDirectoryName(pNameFolderToCeff))
        If pListmapFolder.IndexOf(pList.ToUpper) > -1 Then
            Return True
        End If
        Return False
    End Function
    'Scan tous les dossier pour eviter les nom home
    Private Function GetCibleFolder() As ArrayList
        Dim RetourFolder As String
        Dim pList() = Directory.GetDirectories(Settings.PathProjet)
        Dim mylist As New ArrayList
        For Each RetourFolder In pList
            mylist.Add(Path.GetFileName(RetourFolder).ToUpper)
        Next
        Return mylist
    End Function
#End Region

#Region "Method sub"

    ''' <summary>
    ''' Lists the .mxd files of a folder, then recurses into its subfolders. Descent stops at any
    ''' path containing FolderToExclude, compared case-insensitively. A child folder that denies
    ''' access is skipped without stopping the scan.
    ''' </summary>
    Private Sub ShowDir(ByVal di As DirectoryInfo)

        AddFiles(di)
        If di.FullName.ToLower.Contains(FolderToExclude.ToLower) Then Exit Sub 'just a rule
        For Each diChild As DirectoryInfo In di.GetDirectories
            Try
                ShowDir(diChild)
            Catch ex As UnauthorizedAccessException
            End Try
        Next diChild

    End Sub
    ''' <summary>
    ''' Repeats the exclusion test so the excluded folder's own files are not listed, even though
    ''' ShowDir has already called this method for it.
    ''' </summary>
    Private Sub AddFiles(ByVal di As DirectoryInfo)
        'each file
        If di.FullName.ToLower.Contains(FolderToExclude.ToLower) Then Exit Sub ' just a rule
        Dim RetuorFileName As String
        ' The pattern match is case-insensitive on Windows, so ".mxd" and ".MXD" files are both
        ' collected.
        For Each RetuorFileName In System.IO.Directory.GetFiles(di.FullName, "*.MXD")
            Dim pfileinfo As FileInfo = New FileInfo(RetuorFileName)
            mylistProjects.Add(pfileinfo.FullName)
        Next
    End Sub

    Private Sub GrdProjet_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GrdProjet.BeforeRowColChange
        ' Editing is enabled only when the target cell is in column 2, so the checkboxes can be
        ' toggled but the path and other columns stay read-only.
        If e.NewRange.c1 = 2 Then
            GrdProjet.AllowEditing = True
        Else
            GrdProjet.AllowEditing = False
        End If

    End Sub
    ''' <summary>
    ''' Applies the stored state to every data row, then flips it. Starting from Checked, the first
    ''' click checks all rows and the next click unchecks them.
    ''' </summary>
    Private Sub ButSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSelect.Click
        Dim k As Int32
        If GrdProjet.Rows.Count <= 1 Then Exit Sub
        For k = 1 To GrdProjet.Rows.Count - 1
            GrdProjet.SetCellCheck(k, 2, _Checksate)
        Next
        If _Checksate = CheckEnum.Checked Then
            _Checksate = CheckEnum.Unchecked
        Else
            _Checksate = CheckEnum.Checked
        End If
    End Sub

    ''' <summary>
    ''' Runs the same copy-and-rename steps as BouImporter_Click for each checked row, reading the
    ''' .mxd path from column 1. The progress bar advances one step per row.
    ''' </summary>
    Private Sub ButAddToProjet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddToProjet.Click
        Pb1.Visible = True
        Pb1.Value = 0
        Try
            For k As Int32 = 1 To GrdProjet.Rows.Count - 1
                If GrdProjet.GetCellCheck(k, 2) = CheckEnum.Checked Then
                    Dim RootProjet As String
                    RootProjet = Path.GetDirectoryName(GrdProjet(k, 1))
                    Dim nameProject As String = Path.GetFileName(RootProjet)
                    Dim NewPath As String
                    If nameProject = "" Then
                        nameProject = Path.GetFileNameWithoutExtension(GrdProjet(k, 1))
                        NewPath = IO.Path.Combine(RootProjet, nameProject)
                        Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(NewPath)
                        Dim FileName As String = Path.GetFileName(GrdProjet(k, 1))
                        File.Move(Path.Combine(RootProjet, FileName), Path.Combine(NewPath, FileName))
                        If File.Exists(Path.Combine(RootProjet, "i.units")) Then File.Move(Path.Combine(RootProjet, "i.units"), Path.Combine(NewPath, "i.units"))
                        If File.Exists(Path.Combine(RootProjet, "spref.txt")) Then File.Move(Path.Combine(RootProjet, "spref.txt"), Path.Combine(NewPath, "spref.txt"))
                        RootProjet = IO.Path.Combine(RootProjet, nameProject)
                    End If


                    If Directory.Exists(Path.Combine(Settings.PathProjet, Path.GetFileName(RootProjet))) Then
                        MsgBox(LocalizedStrings.projetMemeNonExisteNouveauNomRenommer, MsgBoxStyle.Information, Settings.NORMENIA_Version)
                        While Directory.Exists(Path.Combine(Settings.PathProjet, nameProject))

                            Dim inc As Int32 = 1
                            While Directory.Exists(Path.Combine(Settings.PathProjet, nameProject & inc.ToString))
                                inc += 1
                            End While
                            nameProject = InputBox(LocalizedStrings.nouveauNomProjet, Settings.NORMENIA_Version, nameProject & inc.ToString)

                            ' Cancelling the new-name prompt skips only this row; the jump lands
                            ' on the progress update and the loop moves on to the next row.
                            If nameProject = "" Then GoTo FIND
                        End While
                    End If


                    Dim folderProjet As String = Path.Combine(Settings.PathProjet, nameProject)

                    My.Computer.FileSystem.CopyDirectory(RootProjet, folderProjet)
                    Dim pMxd() = System.IO.Directory.GetFiles(folderProjet, "*.mxd")
                    For Each mxd In pMxd
                        If Path.GetFileNameWithoutExtension(mxd) <> nameProject Then
                            Dim pDir As String = Path.GetDirectoryName(mxd)
                            Dim p As String = nameProject & ".mxd"
                            Try
                                My.Computer.FileSystem.RenameFile(mxd, p)

                            Catch ex As Exception
                            End Try
                        End If
                        Exit For
                    Next

                    cboProjets.Items.Add(nameProject)
                    cboProjets.SelectedItem = nameProject

                End If
FIND:

                ' The bar stops at its Maximum if there are more rows than steps. DoEvents lets
                ' the form repaint between copies.
                If Pb1.Value < Pb1.Maximum Then
                    Pb1.Value += 1
                    Application.DoEvents()
                End If
            Next
            ' The success message follows the loop. An exception in any row ends the loop and
            ' shows its message instead, and Finally hides the bar either way.
            If Settings.UseFrench Then
                Dim Rep As MsgBoxResult = MsgBox(MessageImportProjectOK, MsgBoxStyle.Information, Settings.NORMENIA_Version)

            Else
                Dim Rep As MsgBoxResult = MsgBox("Add Project was successful", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Settings.NORMENIA_Version)
        Finally
            Pb1.Visible = False
        End Try
    End Sub
#End Region

    Private Enum ListDisplayMode As Integer
        None = 0
        [Single] = 1
        Multiple = 2
    End Enum

    Private Enum ProjectStatusKind As Integer
        Unknown = 0
        Valid = 1
        Invalid = 2
    End Enum

End Class
End Namespace
