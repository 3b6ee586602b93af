' Scans the removable drives from B: to Z: for ZIP files, searching each folder tree recursively,
' and lists them in a grid so the user can pick one. FillBookGrid drives the search: it collects
' drive roots, walks each tree into ArrFileList, then keeps only the files whose parent folder
' name matches a subfolder of the configured project path. Clicking a row highlights it and stores
' its path in _selectedProject. Cancel empties that path before closing, while the add button
' closes and leaves it set, so the caller reads it once the form is gone.
Imports C1.Win.C1FlexGrid

Namespace NORMENIA
Public Class FrmMapFromStick
    ''' <summary>
    ''' Holds full paths of the ZIP files found. FillBookGrid replaces it before the drive walk,
    ''' because CheckFile only appends to it.
    ''' </summary>
    Dim ArrFileList As ArrayList
    Dim FState As CheckEnum = CheckEnum.Checked
    ''' <summary>
    ''' Holds the path of the last clicked row. It is empty after cancel and unchanged after the add
    ''' button closes the form.
    ''' </summary>
    Friend _selectedProject As String
    Private Const DRIVE_HARDDISK As Short = 3
    Private Const DRIVE_CDROM As Short = 5
    Private Const DRIVE_FIXED As Short = 3
    Private Const DRIVE_RAMDISK As Short = 6
    Private Const DRIVE_REMOTE As Short = 4
    Private Const DRIVE_REMOVABLE As Short = 2

    Private Enum SearchPhase
        Idle = 0
        Running = 1
        Done = 2
    End Enum

    ''' <summary>
    ''' The ANSI entry point takes a root such as "E:\" and returns a type code, which is compared
    ''' with DRIVE_REMOVABLE.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias _
         "GetDriveTypeA" (ByVal nDrive As String) As Integer

    Private Sub FrmGridImporter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim style As CellStyle = GrdProjet.Styles.Add("FixedStyle")
        style.BackColor = Color.Orange
        FillBookGrid()
    End Sub

    Private Function FillBookGrid() As Boolean
        Dim ArrDriveUsb As New ArrayList
        ArrFileList = New ArrayList

        ArrDriveUsb = GetDrivesUSB()

        ' Keeping only the header row makes each new search replace the previous results instead
        ' of adding to them.
        GrdProjet.Rows.Count = 1
        GrdProjet.Cols(2).Visible = False

        For i = 0 To ArrDriveUsb.Count - 1
            Dim moDir As System.IO.DirectoryInfo = Nothing
            ' A drive whose existence check throws, such as one that is not ready, is skipped so
            ' the other drives are still searched.
            Try
                'DL0031
                If System.IO.Directory.Exists(ArrDriveUsb(i)) Then
                    moDir = New System.IO.DirectoryInfo(ArrDriveUsb(i))
                End If
            Catch ex As Exception
                Continue For
            End Try

            If Not moDir Is Nothing Then
                Call ProcessDirectory(moDir)
            End If
        Next

        Dim ArrFolder As New ArrayList
        ArrFolder = GetArrFolderPrj()

        ' Example: "E:\Save\ALPHA\a.zip" is listed only if the project path has a subfolder named
        ' "alpha" in any letter case.
        For t = 0 To ArrFileList.Count - 1
            If Not FolderIsPrjExist(ArrFolder, ArrFileList(t).ToString) Then
                Continue For
            End If

            Dim Row As Row = GrdProjet.Rows.Add
            GrdProjet(Row.Index, "FileFullPath") = ArrFileList(t)
        Next

        GrdProjet.Row = 0
        GrdProjet.Col = 0
    End Function

    Private Function FolderIsPrjExist(ByVal ArrfolderStick As ArrayList, ByVal POSPath As String) As Boolean
        ' The parent folder name is upper-cased to match the upper-cased names from
        ' GetArrFolderPrj, since IndexOf compares exactly.
        Dim FolderName As String = IO.Path.GetFileName(IO.Path.GetDirectoryName(POSPath))
        If ArrfolderStick.IndexOf(FolderName.ToUpper) > -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function GetArrFolderPrj() As ArrayList
        Dim ReturnArr As New ArrayList

        Dim ArrdirPrj As String() = System.IO.Directory.GetDirectories(My.Settings.PathProjet)
        For Each SubDir As String In ArrdirPrj
            Dim i As Integer = ReturnArr.Add(System.IO.Path.GetFileName(SubDir).ToUpper)
        Next

        Return ReturnArr
    End Function

    ''' <summary>
    ''' A folder that denies access is dropped along with its subtree. Because each recursive call
    ''' has its own handler, the sibling folders are still walked.
    ''' </summary>
    Private Sub ProcessDirectory(ByVal POMTargetDirectory As IO.DirectoryInfo)
        Try
            CheckFile(POMTargetDirectory)

            Dim poSubDir As IO.DirectoryInfo
            For Each poSubDir In POMTargetDirectory.GetDirectories
                ProcessDirectory(poSubDir)           'appel recursif
            Next
        Catch ex As UnauthorizedAccessException
            Return
        End Try
    End Sub

    Private Sub CheckFile(ByVal POMTargetDirectory As IO.DirectoryInfo)
        Dim poFile As IO.FileInfo
        For Each poFile In POMTargetDirectory.GetFiles("*.ZIP")
            Me.ArrFileList.Add(poFile.FullName)
        Next
    End Sub

    ''' <summary>
    ''' Codes 66 to 90 are the letters B to Z, so A: is never checked. The loop always ends with i
    ''' at 91, so the message shows whenever no removable drive is found.
    ''' </summary>
    Private Function GetDrivesUSB() As ArrayList
        Dim ARrDriveUsb As New ArrayList
        Dim lReturn As Integer, i As Short
        Dim DriveLetter As String
        i = 66

        DriveLetter = Chr(i) + ":\"
        lReturn = GetDriveType(DriveLetter)

        While i < 91
            DriveLetter = Chr(i) + ":\"
            lReturn = GetDriveType(DriveLetter)

            If lReturn = DRIVE_REMOVABLE Then
                ' GetDriveLetter returns its argument unchanged, so each entry is a root such as
                ' "F:\".
                ARrDriveUsb.Add(GetDriveLetter(Chr(i) & ":\"))
            End If

            i += 1
        End While

        If i = 91 And ARrDriveUsb.Count <= 0 Then
            If My.Settings.UseFrench Then
                Dim reponse As MsgBoxResult = MsgBox(MSG106, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TIT044)
            Else
                Dim reponse As MsgBoxResult = MsgBox(MSG061, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TIT026)
            End If

        End If

        Return ARrDriveUsb
    End Function

    ''' <summary>
    ''' Returns the first removable root that holds the IamStick.dat marker file, or an empty string
    ''' if none does. Errors are shown in a message box.
    ''' </summary>
    Private Function GetUsbPath() As String
        Try
            Dim lReturn As Integer, i As Short
            Dim DriveLetter As String
            i = 66

            DriveLetter = Chr(i) + ":\"
            lReturn = GetDriveType(DriveLetter)

            While i < 91
                DriveLetter = Chr(i) + ":\"
                lReturn = GetDriveType(DriveLetter)

                If lReturn = DRIVE_REMOVABLE Then
                    Dim TmpPath As String = Chr(i) & ":\"
                    If (IsDirPathExist(TmpPath)) Then
                        Return Chr(i) & ":\"
                    End If
                End If

                i += 1
            End While

            Return ""
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, My.Settings.NORMENIA_Version)
        End Try
    End Function

    Private Function IsDirPathExist(ByVal pPath As String) As String
        Dim TestFile = pPath & "\IamStick.dat"
        If Not System.IO.File.Exists(pPath & "\IamStick.dat") Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the XML file into a new DataSet. Any read failure returns Nothing instead of raising
    ''' an exception.
    ''' </summary>
    Public Function GetNavComData(ByVal pFileName As String) As DataSet
        Dim DSStickInfo As New DataSet
        Try
            Dim result = DSStickInfo.ReadXml(pFileName)
            Return DSStickInfo
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function GetDriveLetter(ByVal FullPath As String) As String
        Return FullPath
    End Function

    ''' <summary>
    ''' Keeps only the first character as the drive, so "E:\Data\x.zip" becomes "E:\".
    ''' </summary>
    Private Function CleanPathToDrive(ByVal FullPath As String) As String
        Dim Letter As String = Mid(FullPath, 1, 1) & ":\"
        Return Letter
    End Function

    Private Sub ButSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButSearch.Click
        FillBookGrid()
    End Sub

    Private Sub GrdProjet_Click(sender As Object,
    ByVal e As System.EventArgs) Handles GrdProjet.Click

        ' Row 0 is the header, so only data rows respond to a click. All data rows are first reset
        ' to Normal in column 1, so only the clicked row keeps the orange style created at load.
        If GrdProjet.Row > 0 Then
            ButAddToProjet.Text = IO.Path.GetFileNameWithoutExtension(GrdProjet(GrdProjet.Row, "FileFullPath"))
            _selectedProject = GrdProjet(GrdProjet.Row, "FileFullPath")

            For t As Integer = 1 To GrdProjet.Rows.Count - 1
                'DL0016
                GrdProjet.SetCellStyle(t, 1, "Normal")
            Next

            GrdProjet.SetCellStyle(GrdProjet.Row, 1, "FixedStyle")
        End If

    End Sub

    Private Enum CopyStatus
        Pending = 0
        InProgress = 1
        Complete = 2
    End Enum

    Private Sub ButAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAnnuler.Click
        ' The path is emptied before closing, so the caller can tell a cancel apart from a choice.
        _selectedProject = ""
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub ButAddToProjet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButAddToProjet.Click
        ' Closing leaves _selectedProject at the last clicked path, or at its earlier value if no
        ' row was clicked.
        Me.Close()
        GC.Collect()
    End Sub

End Class
End Namespace
