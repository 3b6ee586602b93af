' Lists the removable drives B: to Z: in a grid, keeps the chosen drive letter in _selectedDrive,
' and copies the project database file onto that drive. Load first adds the "ClickedCell" style
' and then fills the grid, and Refresh fills it again. A row change moves the highlight and
' updates _selectedDrive. Save copies the file under a timestamped name, either into a backup
' subfolder (when _folderBackup is set) or to the drive root. Quit clears _selectedDrive before
' closing, while Select closes and keeps it.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.IO
Imports C1.C1Zip


Namespace NORMENIA
Public Class FrmUSBStick

    '---------------------------------------------------------------------
    ' CONSTANTES ET VARIABLES
    '---------------------------------------------------------------------


#Region "variables"
    Private Enum EntryState
        Initial = 0
        Active = 1
        Done = 2
    End Enum

    Private Enum PathChoice
        [Default] = 0
        Folder = 1
        File = 2
    End Enum

    Const coll1 As Short = 3 'Selection (cellule courante ou mix )
    Const coll2 As Short = 5 'lib prefix (foration, Tachy ou
    Const coll3 As Short = 3 'libelle fixe
    Const coll4 As Short = 6 'Resultat chaine de caractere
    Const WidthResult As Short = 4
    Const HeightResult As Short = 2


    ' Declaration d'une fonction Windows API qui permet de scanner les lecteurs
    ' reseaux connectés dans le poste
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" _
    (ByVal nDrive As String) As Integer

    '---------------------------------------------------------------------
    ' VARIABLES PUBLIQUES
    '---------------------------------------------------------------------
    Friend _selectedDrive As String

    Friend _folderBackup As Boolean

#End Region
    '============================================================
    ' GESTION DES EVENEMENTS
    '============================================================


    ' Detection du Lecteur du Raider
    Private Function GetDriveUSBStick(ByVal modeSilent As Boolean) As ArrayList

        ' Checks each letter from B to Z with GetDriveType and keeps those returning 2
        ' (DRIVE_REMOVABLE in the Windows API), each stored as a "X:" string. For example, a stick
        ' on E: and a card reader on F: give {"E:", "F:"}; with none, the list is empty.
        Dim Results As Integer
        Dim ArrListUSBStick As New ArrayList
        Dim I As Short

        'SCAN des ports de B à Z qui ne sont pas des ports réseau
        I = Asc("B")

        Results = GetDriveType(Chr(I) & ":")

        ' Asc("[") is the character code just after "Z", so Z: is the last letter tested; A: is
        ' never tested.
        Do While I < Asc("[") ' tout drive hors reseau
            Results = GetDriveType(Chr(I) & ":")
            If Results = 2 Then
                Dim Position As Integer = ArrListUSBStick.Add(AddItemToComboBox(Chr(I) & ":"))
            End If
            I = I + 1
        Loop

        If I = Asc("[") And ArrListUSBStick.Count <= 0 Then

            If modeSilent = False Then
                If My.Settings.UseFrench = True Then
                    Dim answer3 As MsgBoxResult = MsgBox("Aucun raider trouvé!", MsgBoxStyle.Information, "Détection du raider")
                Else
                    Dim answer3 As MsgBoxResult = MsgBox("No raider found!" & vbLf & vbLf & ". ", MsgBoxStyle.Information, "Raider search")
                End If
            End If

        End If

        Return ArrListUSBStick
    End Function

    ''' <summary>
    ''' Returns the label unchanged, so each list item is the bare drive string that the grid later
    ''' shows.
    ''' </summary>
    Private Function AddItemToComboBox(ByVal label As String) As String
        Return label
    End Function

    'recupère la lettre du Raider sans message
    Private Function GetRaiderDrivePath() As String

        ' Uses the same B to Z scan, but returns the first removable drive at once: with E: and F:
        ' removable it returns "E:". With none it returns an empty string. If an exception is
        ' raised, it shows the message and returns the String default, Nothing.
        Try
            Dim Results As Integer

            Dim I As Short

            'SCAN des ports de B à Z qui ne sont pas des ports réseau
            I = Asc("B")

            Results = GetDriveType(Chr(I) & ":")

            Do While I < Asc("[") ' tout drive hors reseau
                Results = GetDriveType(Chr(I) & ":")
                If Results = 2 Then
                    Return Chr(I) & ":"
                End If
                I = I + 1
            Loop

            GetRaiderDrivePath = ""

        Catch ex As Exception
            ' Affichage du message d'erreur
            Dim answer As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, My.Settings.NORMENIA_Version)
        End Try

    End Function

    ''' <summary>
    ''' The "ClickedCell" style must exist before RenseingrdUsbStick applies it to row 1.
    ''' </summary>
    Private Sub FrmUSBStick_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'color clicked data 
        Dim myCellStyle As C1.Win.C1FlexGrid.CellStyle

        'fixed cellstyle define
        myCellStyle = Me.GrdUSBStick.Styles.Add("ClickedCell")
        myCellStyle.BackColor = Color.Orange

        RenseingrdUsbStick()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a fresh scan while keeping header row 0. It then highlights the first
    ''' drive and makes it _selectedDrive, or sets _selectedDrive to an empty string when no drive
    ''' was found.
    ''' </summary>
    Private Sub RenseingrdUsbStick()

        Dim ArrListUSBStick As New ArrayList

        ' Setting the count to 1 drops every data row, so drives that were removed since the last
        ' scan disappear.
        Me.GrdUSBStick.Rows.Count = 1 'clear all except header 


        ' Passing True hides the "no raider" message, so an empty grid is shown without a prompt.
        ArrListUSBStick = GetDriveUSBStick(True)
        For kj As Integer = 0 To (ArrListUSBStick.Count - 1)

            Dim newItem As C1.Win.C1FlexGrid.Row
            newItem = Me.GrdUSBStick.Rows.Add
            ' Row 0 is the header, so list item kj goes to row kj + 1 in column 1; item 0, for
            ' example, lands in row 1.
            Me.GrdUSBStick(kj + 1, 1) = ArrListUSBStick.Item(kj)

        Next

        If Me.GrdUSBStick.Rows.Count > 1 Then
            Me.GrdUSBStick.SetCellStyle(1, 1, "ClickedCell")
            _selectedDrive = Me.GrdUSBStick(1, 1)
        Else
            _selectedDrive = ""
        End If

    End Sub

    Private Sub ButRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButRefresh.Click
        RenseingrdUsbStick()
    End Sub

    ''' <summary>
    ''' Clearing the selection before closing lets the caller see that no drive was chosen.
    ''' ButSelect_Click closes without clearing, so the current row's drive stays selected.
    ''' </summary>
    Private Sub ButQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButQuit.Click
        _selectedDrive = ""
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub ButSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButSelect.Click

        Me.Close()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Resets column 1 of every data row to "NormalCell" and then marks only the new current row.
    ''' This keeps exactly one highlighted drive, and _selectedDrive always follows that row.
    ''' </summary>
    Private Sub GrdUSBStick_AfterRowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles GrdUSBStick.AfterRowColChange

        Dim I As Integer
        For I = 1 To Me.GrdUSBStick.Rows.Count - 1
            Me.GrdUSBStick.SetCellStyle(I, 1, "NormalCell")
        Next

        Me.GrdUSBStick.SetCellStyle(eventArgs.NewRange.r1, 1, "ClickedCell")

        _selectedDrive = Me.GrdUSBStick(eventArgs.NewRange.r1, 1)

    End Sub

    ''' <summary>
    ''' Both branches require a data row, ask for Yes/No confirmation, and then copy with overwrite.
    ''' The file name is built as the current time formatted with c_FormatStandardDateExport, then
    ''' c_RaiderDatabase, then IdMAchine, then the extension. Only the destination differs between
    ''' the branches.
    ''' </summary>
    Private Sub ButSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButSave.Click

        If _folderBackup = True Then
            Dim RaiderDAtabase As String = IO.Path.Combine(My.Settings.PathProjet, Main_Tables.c_NameDataBaseR2)

            Dim Idx As Integer = Me.GrdUSBStick.Row
            Dim UsbStickPath As String

            ' A Row below 1 means the header row or no data row is current, so there is no drive
            ' to read.
            If Me.GrdUSBStick.Row < 1 Then
                If My.Settings.UseFrench Then
                    Dim answer4 As MsgBoxResult = MsgBox("Vous devez sélectionnez une clé USB", MsgBoxStyle.Information, "Sauvegarde des Données - clé USB")
                Else
                    Dim answer5 As MsgBoxResult = MsgBox("You must choose a USB STICK", MsgBoxStyle.Information, "Data Backup -  USB STICK")
                End If
                Exit Sub
            End If

            ' The drive letters are written to grid column 1, so this reads column 1 of the
            ' selected row.
            UsbStickPath = Me.GrdUSBStick(Idx, 1)
            Dim MessMsg As String = "Vous allez sauvegarder le projet courant sur la cle 'USB' dans '" & UsbStickPath & "', êtes-vous sur de vouloir poursuivre?"
            If My.Settings.UseFrench = False Then
                MessMsg = "You are now going to backup the running project on the 'USB' device '" & UsbStickPath & "'." & vbLf & "Do you want to continue."
            End If
            Dim answer As MsgBoxResult = MsgBox(MessMsg, MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
            If answer = MsgBoxResult.No Then
                Exit Sub
            End If

            ' When the database file or the drive path does not exist, nothing is copied and no
            ' message is shown, but the form still reaches Close.
            If File.Exists(RaiderDAtabase) Then

                If Directory.Exists(UsbStickPath) Then

                    ' Creates the backup subfolder on the first backup to that drive, so the copy
                    ' below has an existing target folder.
                    If Directory.Exists(Path.Combine(UsbStickPath, Transfert.c_UsbstickSauvegardes)) = False Then
                        Dim di As DirectoryInfo = Directory.CreateDirectory(Path.Combine(UsbStickPath, Transfert.c_UsbstickSauvegardes))
                    End If

                    UsbStickPath = Path.Combine(UsbStickPath, Transfert.c_UsbstickSauvegardes)

                    Try
                        My.Computer.FileSystem.CopyFile(RaiderDAtabase, Path.Combine(UsbStickPath, Now.ToString(Main_Tlsp.c_FormatStandardDateExport) & Main_Tables.c_RaiderDatabase & My.Settings.IdMAchine & c_Extensionbase), True)
                        If My.Settings.UseFrench Then
                            Dim answer2 As MsgBoxResult = MsgBox("Données copiées avec succés", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        Else
                            Dim answer2 As MsgBoxResult = MsgBox("Data was copied", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        End If
                    Catch ex As Exception
                        Dim answer2 As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        ' A failed copy returns before Close, so the form stays open for another
                        ' try; success falls through and closes the form.
                        Exit Sub
                    End Try

                End If
            End If
        Else
            Dim RaiderDAtabase As String = IO.Path.Combine(My.Settings.PathProjet, Main_Tables.c_NameDataBaseR2)

            Dim Idx As Integer = Me.GrdUSBStick.Row
            Dim UsbStickPath As String

            If Me.GrdUSBStick.Row < 1 Then
                If My.Settings.UseFrench Then
                    Dim answer4 As MsgBoxResult = MsgBox("Vous devez sélectionnez une clé USB", MsgBoxStyle.Information, "Sauvegarde des Données - clé USB")
                Else
                    Dim answer5 As MsgBoxResult = MsgBox("You must choose a USB STICK", MsgBoxStyle.Information, "Data Backup -  USB STICK")
                End If
                Exit Sub
            End If

            UsbStickPath = Me.GrdUSBStick(Idx, 1)
            Dim MessMsg As String = "Vous allez sauvegarder le projet courant sur la cle 'USB' dans '" & UsbStickPath & "', êtes-vous sur de vouloir poursuivre?"
            If My.Settings.UseFrench = False Then
                MessMsg = "You are now going to backup the running project on the 'USB' device '" & UsbStickPath & "'." & vbLf & "Do you want to continue."
            End If
            Dim answer As MsgBoxResult = MsgBox(MessMsg, MsgBoxStyle.YesNo, My.Settings.NORMENIA_Version)
            If answer = MsgBoxResult.No Then
                Exit Sub
            End If

            ' This branch copies straight into the path read from the grid, with no subfolder.
            If File.Exists(RaiderDAtabase) Then

                If Directory.Exists(UsbStickPath) Then

                    Try
                        File.Copy(RaiderDAtabase, Path.Combine(UsbStickPath, Now.ToString(Main_Tlsp.c_FormatStandardDateExport) & Main_Tables.c_RaiderDatabase & My.Settings.IdMAchine & Main_Tables.c_Extensionbase), True)
                        If My.Settings.UseFrench Then
                            Dim answer2 As MsgBoxResult = MsgBox("Données copiées avec succés", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        Else
                            Dim answer2 As MsgBoxResult = MsgBox("Data was copied", MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        End If
                    Catch ex As Exception
                        Dim answer2 As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.Information, My.Settings.NORMENIA_Version)
                        Exit Sub
                    End Try

                End If
            End If
        End If


        ' Reached after a successful copy or when the source or drive was missing. Answering No or
        ' a failed copy return earlier and leave the form open.
        Me.Close()
        GC.Collect()


    End Sub

    ''' <summary>
    ''' Gets a new temporary file name, creates a password-protected C1Zip archive at that path,
    ''' adds the project database file as an entry, and returns the archive path for the caller to
    ''' use.
    ''' </summary>
    Private Function CreateZip() As String

        Dim RaiderDAtabase As String = Path.GetTempFileName()

        Dim zip As C1ZipFile = New C1ZipFile()
        Dim RootDirectory As String
        RootDirectory = IO.Path.Combine(My.Settings.PathProjet, Main_Tables.c_NameDataBaseR2)

        zip.Password = Main_Tables.c_PWD
        zip.Create(RaiderDAtabase)
        zip.Password = Main_Tables.c_PWD
        zip.Entries.Add(RootDirectory)
        Return RaiderDAtabase

    End Function

End Class
End Namespace
