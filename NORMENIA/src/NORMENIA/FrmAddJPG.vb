' Finds photos on removable drives or in a chosen folder, copies the selected ones into the open
' project's photo folder, and deletes selected photos from that folder. SearchJPGFromUSB runs at
' load and from its button, and FindJPGFromDir runs from the browse and search buttons. Each one
' rebuilds mAlListJPGFiles through GetAllJPGFromFolder and CheminComplet. Each then fills
' GrdProjet with the found files and GrdDelete with the project files from ReadAllFileJPGProjet.
' ButAddToProjet_Click copies ticked GrdProjet rows into mVarDirJPG, and ButDel_Click deletes
' ticked GrdDelete rows and lists the folder again. Form1_Load must run before any search because
' it sets mVarDirJPG, creates the folder and adds the "CopyJPG" style the fill loops apply.
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class FrmAddJPG

    ' ================================================================================
    ' Declare
    ' ================================================================================
    Private mAlListJPGFiles As ArrayList
    ''' <summary>
    ''' Project photo folder that every copy is written into. Form1_Load sets it and creates the
    ''' folder if it is missing.
    ''' </summary>
    Private mVarDirJPG As String
    Private Enum ScanResult
        Unchecked
        Checked
        Indeterminate
    End Enum
    Private Enum ActionResult
        None
        Succeeded
        Failed
    End Enum
    ''' <summary>
    ''' ANSI kernel32 call that takes a root such as "E:\" and returns a numeric drive type.
    ''' GetDrivesAvailable and GetJPGFromUSB act only on the value 2.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer
    ''' <summary>
    ''' Check state given to the selection cell of each found photo not yet in the project. Being
    ''' Checked, new photos are selected for copying by default.
    ''' </summary>
    Private mEnuCheck As C1.Win.C1FlexGrid.CheckEnum = C1.Win.C1FlexGrid.CheckEnum.Checked
    Private mVarPathProjet As String

    Private Const c_ColGrdLstJPG_FullName As Short = 3
    Private Const c_ColGrdLstJPG_LPath As Short = 5
    Private Const c_ColGrdLstJPG_Sel As Short = 3

    ''' <summary>
    ''' Column 2 is the tick column in both grids. The fill loops set checks there, the button
    ''' handlers read column 2, and the BeforeRowColChange handlers allow editing only there.
    ''' </summary>
    Private Const c_ColGrdLstCopyed_FullName As Short = 6
    Private Const c_ColGrdLstCopyed_LPath As Short = 4
    Private Const c_ColGrdLstCopyed_Sel As Short = 2

    ' ================================================================================
    ' Purpose : Search JPG from form
    ' Inputs  :
    ' Outputs :
    ' ================================================================================
    Private Sub ButSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSearch.Click
        ' Scans the folder currently shown in lblDirName. The result is ignored because
        ' FindJPGFromDir reports an invalid folder itself.
        Dim tempFind As Boolean
        tempFind = FindJPGFromDir(lblDirName.Text)
    End Sub

    ''' <summary>
    ''' Scans the root of each removable drive, up to two levels of subfolders deep. pBlnSearchAll
    ''' only decides whether GetDrivesAvailable reports that no key was found.
    ''' </summary>
    Private Function SearchJPGFromUSB(ByVal pBlnSearchAll As Boolean) As Boolean
        Dim tempAlDir As New ArrayList
        Dim tempDirInfo As System.IO.DirectoryInfo
        Dim ii As Integer
        ' ================================================================================
        ' Get list of drive
        ' ================================================================================
        mAlListJPGFiles = New ArrayList
        ' Entries are bare drive roots such as "E:", coming unchanged from FindStickJPGGallery.
        tempAlDir = GetDrivesAvailable(pBlnSearchAll)

        ' Setting the count to 1 keeps only the header row, which clears the previous search
        ' before new rows are added.
        GrdProjet.Rows.Count = 1

        For ii = 0 To (tempAlDir.Count - 1)
            tempDirInfo = Nothing
            ' A drive that throws while being checked is skipped. lblDirName is left showing the
            ' last drive that could be opened.
            Try
                If System.IO.Directory.Exists(tempAlDir(ii)) Then
                    tempDirInfo = New System.IO.DirectoryInfo(tempAlDir(ii))
                    lblDirName.Text = tempAlDir(ii)
                End If
            Catch ex As Exception
                Continue For
            End Try

            If Not tempDirInfo Is Nothing Then
                GetAllJPGFromFolder(tempDirInfo)
            End If
        Next

        ' Bare file names in the project folder. They are used both to list GrdDelete and to
        ' decide which found photos are already present.
        Dim tempAlFiles As New ArrayList
        tempAlFiles = ReadAllFileJPGProjet()
        GrdDelete.Rows.Count = 1

        'Enregistre les fichiers du projet
        Dim tempProjetJPGDir As String = System.IO.Path.Combine(Settings.PathProjet, Settings.LastOpen) + VarJpgDir

        ' Each row holds the project folder path plus the file's name, e.g. ...\IMG1.jpg.
        For ii = 0 To (tempAlFiles.Count - 1)
            Dim tempRow As C1.Win.C1FlexGrid.Row = GrdDelete.Rows.Add
            GrdDelete.Item(ii + 1, "LPath") = System.IO.Path.Combine(tempProjetJPGDir, tempAlFiles(ii))
        Next

        For ii = 0 To (mAlListJPGFiles.Count - 1)
            Dim tempRow As C1.Win.C1FlexGrid.Row = Me.GrdProjet.Rows.Add
            GrdProjet.Item(ii + 1, "LPath") = mAlListJPGFiles(ii)
            ' Matching is by file name only, without regard to case, so IMG1.jpg on a stick counts as
            ' present when the project holds img1.JPG, whatever folder it came from. Present photos get
            ' the orange style and stay unticked, and new ones are ticked with mEnuCheck.
            If ValideFileExistToProjet(tempAlFiles, mAlListJPGFiles(ii).ToString) = False Then
                GrdProjet.SetCellCheck(ii + 1, c_ColGrdLstCopyed_Sel, mEnuCheck)
            Else
                GrdProjet.SetCellStyle(ii + 1, 1, "CopyJPG")
            End If
        Next
        ' Moves the current cell to the fixed top-left cell, away from the tick column.
        GrdProjet.Row = 0
        GrdProjet.Col = 0
    End Function
    ''' <summary>
    ''' Lists the photos in pStrDir and two levels of its subfolders, plus .gtg photos at its own
    ''' level. A missing folder shows a message in the language chosen by Settings.UseFrench and
    ''' returns False without touching the grids.
    ''' </summary>
    Private Function FindJPGFromDir(ByVal pStrDir As String) As Boolean
        Dim tempDirInfo As System.IO.DirectoryInfo
        Dim ii As Integer

        If Not System.IO.Directory.Exists(pStrDir) Then
            If Settings.UseFrench Then
                MsgBox("Répertoire non valide.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            Else
                MsgBox("Invalid directory.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
            End If
            Return False
        End If
        mAlListJPGFiles = New ArrayList
        tempDirInfo = New System.IO.DirectoryInfo(pStrDir)

        If Not tempDirInfo Is Nothing Then
            GetAllJPGFromFolder(tempDirInfo)
            ' CheminComplet has already added the root's .jpeg files. ReadAllFileJPG checks
            ' Contains before adding .jpeg files, so those are not listed twice.
            ReadAllFileJPG(tempDirInfo)
        End If

        Dim tempAlFiles As New ArrayList
        tempAlFiles = ReadAllFileJPGProjet()

        'Enregistre les fichiers du projet
        Dim tempProjetJPGDir As String = System.IO.Path.Combine(Settings.PathProjet, Settings.LastOpen) + VarJpgDir
        GrdDelete.Rows.Count = 1

        For ii = 0 To (tempAlFiles.Count - 1)
            Dim tempRow As C1.Win.C1FlexGrid.Row = GrdDelete.Rows.Add
            GrdDelete.Item(ii + 1, "LPath") = System.IO.Path.Combine(tempProjetJPGDir, tempAlFiles(ii))
        Next

        ' Unlike SearchJPGFromUSB, this grid is cleared only after the scan has finished.
        GrdProjet.Rows.Count = 1
        For ii = 0 To (mAlListJPGFiles.Count - 1)
            Dim tempRow As C1.Win.C1FlexGrid.Row = Me.GrdProjet.Rows.Add
            GrdProjet.Item(ii + 1, "LPath") = mAlListJPGFiles(ii)
            If ValideFileExistToProjet(tempAlFiles, mAlListJPGFiles(ii).ToString) = False Then
                GrdProjet.SetCellCheck(ii + 1, c_ColGrdLstCopyed_Sel, mEnuCheck)
            Else
                GrdProjet.SetCellStyle(ii + 1, 1, "CopyJPG")
            End If
        Next
        GrdProjet.Row = 0
        GrdProjet.Col = 0
    End Function


    ''' <summary>
    ''' Called only from FindJPGFromDir, so .gtg photos are listed from a chosen folder's own level
    ''' and never from a USB scan. A .gtg is kept only when files with the same base name and the
    ''' .gts and .sfr extensions sit beside it. For example, A.gtg needs A.gts and A.sfr.
    ''' </summary>
    Private Sub ReadAllFileJPG(ByVal pDir As DirectoryInfo)
        Dim pFile As FileInfo
        ' ================================================================================
        ' Trie les fichiers JPG
        ' ================================================================================

        For Each pFile In pDir.GetFiles("*.gtg")
            If System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pFile.FullName), System.IO.Path.GetFileNameWithoutExtension(pFile.FullName) + ".gts")) Then
                If System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pFile.FullName), System.IO.Path.GetFileNameWithoutExtension(pFile.FullName) + ".sfr")) Then
                    mAlListJPGFiles.Add(pFile.FullName)
                End If
            End If
        Next

        ' ================================================================================
        ' Trier les autres fichiers GPS
        ' ================================================================================
        Dim pFileger As FileInfo
        For Each pFileger In pDir.GetFiles("*.jpeg")
            If Not mAlListJPGFiles.Contains(pFileger.FullName) Then mAlListJPGFiles.Add(pFileger.FullName)
        Next
    End Sub

    ''' <summary>
    ''' Searches pDirIn itself, each first-level subfolder and each second-level subfolder, and goes
    ''' no deeper. On drive E:, E:\DCIM\100 is searched but E:\DCIM\100\X is not.
    ''' </summary>
    Private Sub GetAllJPGFromFolder(ByVal pDirIn As DirectoryInfo)
        Dim pDirNext As DirectoryInfo
        CheminComplet(pDirIn)
        Dim tempAlDir As New ArrayList
        For Each pDirNext In pDirIn.GetDirectories()
            ' Folders whose access rules are protected (inheritance turned off) are skipped only
            ' at the first level. Their subfolders are not tested this way. Where the rules can't
            ' be read (Mono), the folder is read.
            Try
                ' GetAccessControl is only available on some platforms. Where it throws
                ' PlatformNotSupportedException the folder is still listed.
                If pDirNext.GetAccessControl().AreAccessRulesProtected Then Continue For
            Catch ex As PlatformNotSupportedException
            End Try
            tempAlDir.Add(pDirNext)
        Next

        For ii As Integer = 0 To (tempAlDir.Count - 1)
            pDirNext = tempAlDir(ii)

            CheminComplet(pDirNext)
            For Each pDir2 As DirectoryInfo In pDirNext.GetDirectories()
                CheminComplet(pDir2)
                ' PB1 moves one step per second-level folder and wraps to 0 at its maximum, so it
                ' shows activity rather than a share done. DoEvents lets the form repaint and
                ' handle input during long scans.
                If PB1.Value < PB1.Maximum Then
                    PB1.Value += 1
                Else
                    PB1.Value = 0
                End If
                Application.DoEvents()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends matches from pDir alone, not its subfolders. A .jpg is kept only when same-named
    ''' .gts and .sfr files are in the same folder. For example, IMG1.jpg needs IMG1.gts and
    ''' IMG1.sfr, while .jpeg files are added with no such check.
    ''' </summary>
    Private Sub CheminComplet(ByVal pDir As DirectoryInfo)
        Dim pFile As FileInfo
        For Each pFile In pDir.GetFiles("*.jpg")
            If System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pFile.FullName), System.IO.Path.GetFileNameWithoutExtension(pFile.FullName) + ".gts")) Then
                If System.IO.File.Exists(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(pFile.FullName), System.IO.Path.GetFileNameWithoutExtension(pFile.FullName) + ".sfr")) Then
                    mAlListJPGFiles.Add(pFile.FullName)
                End If
            End If
        Next

        For Each pFile In pDir.GetFiles("*.jpeg")
            mAlListJPGFiles.Add(pFile.FullName)
        Next
    End Sub

    ''' <summary>
    ''' Only the name part of pVarFile is compared, against list entries that are bare names. The
    ''' result is True on the first match and False for an empty list.
    ''' </summary>
    Private Function ValideFileExistToProjet(ByVal pAl As ArrayList, ByVal pVarFile As String) As Boolean
        ' ================================================================================
        ' Unique File
        ' ================================================================================
        Dim tempNameFile As String = System.IO.Path.GetFileName(pVarFile)
        ' The names are compared without regard to case.
        If pAl.Cast(Of String).Any(Function(n) String.Equals(n, tempNameFile, StringComparison.OrdinalIgnoreCase)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns bare names grouped by extension: .jpg, then .gtg, then .jpeg. Companion .gts and
    ''' .sfr files are not listed, so GrdDelete has one row per photo. Directory.GetFiles throws
    ''' when the folder is missing, which is why Form1_Load creates it before the first search.
    ''' </summary>
    Private Function ReadAllFileJPGProjet() As ArrayList
        Dim tempReturnAl As New ArrayList
        Dim tempProjetJPGDir As String = System.IO.Path.Combine(Settings.PathProjet, Settings.LastOpen) + VarJpgDir
        '=======================================================
        For Each pFile As String In System.IO.Directory.GetFiles(tempProjetJPGDir, "*.jpg")
            tempReturnAl.Add(System.IO.Path.GetFileName(pFile))
        Next
        For Each pFile As String In System.IO.Directory.GetFiles(tempProjetJPGDir, "*.gtg")
            tempReturnAl.Add(System.IO.Path.GetFileName(pFile))
        Next
        For Each pFile As String In System.IO.Directory.GetFiles(tempProjetJPGDir, "*.jpeg")
            tempReturnAl.Add(System.IO.Path.GetFileName(pFile))
        Next
        Return tempReturnAl
    End Function


    ''' <summary>
    ''' Character codes 66 to 90 are the letters B to Z, so drive A is never tried. Only drives
    ''' whose type is 2 are added, as "E:" style roots.
    ''' </summary>
    Private Function GetDrivesAvailable(ByVal pBlnSearchAll As Boolean) As ArrayList
        Dim tempAlReturn As New ArrayList
        Dim ss As String
        Dim cc As Integer
        Dim tempInt As Short
        ' ================================================================================
        ' Get List of Drive
        ' ================================================================================

        For tempInt = 66 To 90
            ss = Chr(tempInt) & ":\"
            cc = GetDriveType(ss)
            Select Case cc
                Case 2 'DRIVE_REMOVABLE
                    tempAlReturn.Add(FindStickJPGGallery(Chr(tempInt) & ":"))
            End Select
        Next
        ' After the loop completes, tempInt holds 91. The message therefore depends only on an
        ' empty list and on pBlnSearchAll being False.
        If (tempInt = 91 And tempAlReturn.Count <= 0) Then
            If pBlnSearchAll = False Then
                If Settings.UseFrench Then
                    MsgBox("Aucune clé USB à été trouvé.", MsgBoxStyle.Information, "Copier fichiers JPG.")
                Else
                    MsgBox("No USB key found.", MsgBoxStyle.Information, "Copier fichiers JPG.")
                End If
            End If
        End If
        Return tempAlReturn
    End Function

    ''' <summary>
    ''' Returns the drive root unchanged, e.g. "E:" stays "E:".
    ''' </summary>
    Private Function FindStickJPGGallery(ByVal pDriveLetter As String) As String
        Return pDriveLetter
    End Function
    ''' <summary>
    ''' Returns the first removable drive from B to Z for which IsJPGGalleryExists is true, or "" if
    ''' there is none. An exception shows its message in a box.
    ''' </summary>
    Private Function GetJPGFromUSB() As String
        Try
            Dim ss As String
            Dim cc As Integer
            Dim tempInt As Short

            ' ================================================================================
            ' Get List of Drive
            ' ================================================================================

            For tempInt = 66 To 90
                ss = Chr(tempInt) & ":\"
                cc = GetDriveType(ss)
                Select Case cc
                    Case 2 'DRIVE_REMOVABLE
                        If IsJPGGalleryExists(Chr(tempInt) & ":") Then
                            Return Chr(tempInt) & ":"
                        End If
                End Select
            Next
            Return ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Settings.NORMENIA_Version)
        End Try
    End Function
    Private Function IsJPGGalleryExists(ByVal pJPGFile As String) As String
        Dim tempJPGFile As String

        tempJPGFile = pJPGFile + ":\"
        If System.IO.File.Exists(pJPGFile + ":\") = False Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Reads an XML file into a DataSet. Any read or parse error returns Nothing instead of
    ''' throwing, so callers must test for Nothing.
    ''' </summary>
    Public Function GetNavComData(ByVal pFileName As String) As DataSet
        Dim ds As New DataSet
        Try
            ds.ReadXml(pFileName)
            Return ds
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keeps the first character and adds a colon, so "E:\Photos" gives "E:".
    ''' </summary>
    Private Function TakeDriveLetter(ByVal DrvLetter As String) As String
        Dim tempdrvLetter As String
        tempdrvLetter = Mid(DrvLetter, 1, 1) + ":"
        Return tempdrvLetter
    End Function

    ''' <summary>
    ''' The folder is created first so ReadAllFileJPGProjet does not throw for a new project. The
    ''' "CopyJPG" style is added before the search because the fill loops apply it to rows already
    ''' in the project. The startup scan passes False, so a missing USB key is reported.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursor.Current
        mVarDirJPG = System.IO.Path.Combine(Settings.PathProjet, Settings.LastOpen) + VarJpgDir
        If Not System.IO.Directory.Exists(mVarDirJPG) Then
            System.IO.Directory.CreateDirectory(mVarDirJPG)
        End If

        Dim st As C1.Win.C1FlexGrid.CellStyle = GrdProjet.Styles.Add("CopyJPG")
        st.BackColor = Color.Orange
        Dim ttempSearch As Boolean = SearchJPGFromUSB(False)
    End Sub

    ' [ VALVOBEX-0328 ] Gestion des photos : vérifier l'extraction à partir d'une clef USB
    Private Sub btnSelectFile_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectFile.Click
        ' Using disposes the dialog. Nothing is rescanned unless the user confirms a folder that
        ' exists.
        Using dlg As New FolderBrowserDialog
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                lblDirName.Text = dlg.SelectedPath
                If IO.Directory.Exists(lblDirName.Text) Then
                    FindJPGFromDir(lblDirName.Text)
                End If
            End If
        End Using
    End Sub

    Private Sub ButFindUSBStick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButFindUSBStick.Click
        ' ================================================================================
        ' Recherche les photos dans toutes les clés USB
        ' ================================================================================
        SearchJPGFromUSB(False)
    End Sub

    ''' <summary>
    ''' Copies each row ticked in column 2 into mVarDirJPG, overwriting any file of the same name. A
    ''' .jpeg is copied alone, while .jpg and .gtg files also bring their .gts and .sfr companions.
    ''' For example, E:\DCIM\IMG1.jpg gives IMG1.jpg, IMG1.gts and IMG1.sfr in the project folder.
    ''' The completion message is shown whatever happened to each row.
    ''' </summary>
    Private Sub ButAddToProjet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddToProjet.Click
        Dim pstrChaine As String
        For ii As Integer = 1 To Me.GrdProjet.Rows.Count - 1
            If Me.GrdProjet.GetCellCheck(ii, 2) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                ' Any error on a row, such as a missing companion, is swallowed and the loop moves
                ' on. Files already copied for that row stay in the project.
                Try
                    'VALVOBEX-0274 cette ligne permet de vérifier si le fichier existe avant de le copier .
                    pstrChaine = Me.GrdProjet.Item(ii, "LPath")
                    If System.IO.Path.GetExtension(pstrChaine).ToLower <> ".jpeg" Then
                        If System.IO.File.Exists(pstrChaine) Then
                            Select Case System.IO.Path.GetExtension(pstrChaine).ToLower
                                Case (".jpg")
                                    'Enregistre le fichier Jpg
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                                    'Enregistre le fichier gts
                                    pstrChaine = System.IO.Path.ChangeExtension(pstrChaine, ".gts")
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                                    'Enregistre le fichier Sfr
                                    pstrChaine = System.IO.Path.ChangeExtension(pstrChaine, ".sfr")
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)

                                ' Path.ChangeExtension adds the dot when it is missing, so "gts"
                                ' and ".gts" give the same name.
                                Case (".gtg")
                                    'Enregistre le fichier Jpg
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                                    'Enregistre le fichier gts
                                    pstrChaine = System.IO.Path.ChangeExtension(pstrChaine, "gts")
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                                    'Enregistre le fichier Sfr
                                    pstrChaine = System.IO.Path.ChangeExtension(pstrChaine, "sfr")
                                    System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                            End Select
                        End If

                    Else
                        System.IO.File.Copy(pstrChaine, System.IO.Path.Combine(mVarDirJPG, System.IO.Path.GetFileName(pstrChaine)), True)
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        If Settings.UseFrench Then
            MsgBox("Le transfert des photos est terminé.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
        Else
            MsgBox("The photo transfer is complete.", MsgBoxStyle.Information, Settings.NORMENIA_Version)
        End If
    End Sub

    ''' <summary>
    ''' NewRange.c1 is the left column of the cell being entered. Only the tick column becomes
    ''' editable, so the path cells stay read-only.
    ''' </summary>
    Private Sub GrdProjet_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GrdProjet.BeforeRowColChange
        If e.NewRange.c1 = 2 Then
            GrdProjet.AllowEditing = True
        Else
            GrdProjet.AllowEditing = False
        End If
    End Sub

    ''' <summary>
    ''' Closes the form, then forces a garbage collection.
    ''' </summary>
    Private Sub ButSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSelect.Click
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, and answering No leaves everything untouched. It then deletes each
    ''' ticked project photo, removing .gts and .sfr companions for .jpg and .gtg photos when they
    ''' exist, and lists the folder again.
    ''' </summary>
    Private Sub ButDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDel.Click
        Dim tempMessage As String = "Etes-vous sûr de vouloir supprimer sur le GPS les photos non sélectionnées ?"
        If Settings.UseFrench = False Then
            tempMessage = "Are you sure you want to remove from the GPS images not selected ?"
        End If
        If MsgBox(tempMessage, MsgBoxStyle.YesNo, Settings.NORMENIA_Version) = MsgBoxResult.No Then
            Exit Sub
        End If
        Dim ii As Integer
        Dim tempAlFiles As ArrayList
        Dim tempNomFichier As String
        Dim tempString As String
        For ii = 1 To Me.GrdDelete.Rows.Count - 1
            If Me.GrdDelete.GetCellCheck(ii, 2) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                tempNomFichier = Me.GrdDelete.Item(ii, "LPath")
                ' Rows whose file is already gone are skipped without error.
                If System.IO.File.Exists(tempNomFichier) = False Then
                    Continue For
                End If
                ' Errors on a row are ignored, so other rows are still processed.
                Try
                    System.IO.File.Delete(tempNomFichier)
                    Select Case System.IO.Path.GetExtension(tempNomFichier).ToLower
                        Case ".jpg"
                            tempString = System.IO.Path.ChangeExtension(tempNomFichier, ".gts")
                            If System.IO.File.Exists(tempString) = True Then
                                System.IO.File.Delete(tempString)
                            End If
                            tempString = System.IO.Path.ChangeExtension(tempNomFichier, ".sfr")
                            If System.IO.File.Exists(tempString) = True Then
                                System.IO.File.Delete(tempString)
                            End If
                        Case ".gtg"
                            tempString = System.IO.Path.ChangeExtension(tempNomFichier, "gts")
                            If System.IO.File.Exists(tempString) = True Then
                                System.IO.File.Delete(tempString)
                            End If
                            tempString = System.IO.Path.ChangeExtension(tempNomFichier, "sfr")
                            If System.IO.File.Exists(tempString) = True Then
                                System.IO.File.Delete(tempString)
                            End If
                    End Select
                    System.IO.File.Delete(tempNomFichier)
                Catch ex As Exception

                End Try
            End If
        Next
        ' Rebuilding from the folder removes the rows of deleted files and clears every tick.
        tempAlFiles = New ArrayList
        tempAlFiles = ReadAllFileJPGProjet()
        GrdDelete.Rows.Count = 1
        Dim tempProjetJPGDir As String = System.IO.Path.Combine(Settings.PathProjet, Settings.LastOpen) + VarJpgDir

        For jj As Integer = 0 To (tempAlFiles.Count - 1)
            Dim tempRow As C1.Win.C1FlexGrid.Row = GrdDelete.Rows.Add
            GrdDelete.Item(jj + 1, "LPath") = System.IO.Path.Combine(tempProjetJPGDir, tempAlFiles(jj))
        Next
    End Sub

    ''' <summary>
    ''' Same rule as in GrdProjet: only column 2, the tick column, can be edited in GrdDelete.
    ''' </summary>
    Private Sub GrdDelete_BeforeRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GrdDelete.BeforeRowColChange
        If e.NewRange.c1 = 2 Then
            GrdDelete.AllowEditing = True
        Else
            GrdDelete.AllowEditing = False
        End If
    End Sub
End Class
End Namespace
