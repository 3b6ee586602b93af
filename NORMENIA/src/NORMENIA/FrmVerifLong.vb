' Records longitudinal verification entries in a grid, each holding a machine value, a real
' measure, a correction flag and an optional coordinate. Saving first validates input, then
' inserts the new entry and exports the whole grid to Excel in the archive folder and to XML in
' the project folder. On load that XML is read back, so entries accumulate across sessions.
' _currentCoordinate is Friend and must be set by other code in the assembly before saving, or X
' and Y stay empty.
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports ESRI.ArcGIS.Mobile.Geometries
Imports Support

Namespace NORMENIA
Public Class FrmVerifLong

#Region " Global Declarations "
    Private _process As Process
    Friend _currentCoordinate As Coordinate

#End Region

    ''' <summary>
    ''' Turns off WOW64 file-system redirection for the calling thread, so a 32-bit process asking
    ''' for a system32 path reaches the native folder rather than SysWOW64.
    ''' </summary>
    Public Declare Ansi Function Wow64DisableWow64FsRedirection Lib "kernel32" (ByRef oldvalue As Long) As Boolean

    Private Sub OpenCharacterEditor(ByVal sender As [Object], ByVal e As EventArgs)
        Try
            Try
                Dim exePath As String = "C:\WINDOWS\system32\eudcedit.exe"
                Dim b As Long = 0
                ' Has to run before Process.Start so the hard-coded system32 path resolves to the
                ' native folder.
                Wow64DisableWow64FsRedirection(b)
                Dim editorProcess As Process = Process.Start(exePath)
            Catch ex As Exception
                Try
                Catch ex2 As Exception
                End Try
                ' Rethrowing passes any launch failure to the outer handler, which picks its
                ' message box by the language setting.
                Throw

            End Try
        Catch ex As Exception
            If SettingsModule.Settings.UseFrench Then
                MsgBox("", MsgBoxStyle.OkOnly)
            Else
                MsgBox("", MsgBoxStyle.OkOnly)
            End If
        End Try
    End Sub

    Private Sub btnEnregistrer_Click(ByVal sender As [Object], ByVal e As EventArgs) Handles btnEnregistrer.Click
        If ValidateAndInsertRow() Then
            Dim dir As String = SettingsModule.Settings.ArchDir
            ' Only the XML copy is reloaded on startup; the Excel file is an archive export.
            dir = Path.Combine(dir, "Verifications_longitudinale.xls")
            GrdInfoVL.SaveExcel(dir)

            dir = SettingsModule.Settings.PathProjet
            dir = Path.Combine(dir, "Verifications_longitudinale.xml")
            GrdInfoVL.WriteXml(dir)
        End If
    End Sub

    Private Sub FrmVerifLong_Load(ByVal sender As [Object], ByVal e As EventArgs) Handles MyBase.Load
        Dim dir As String = SettingsModule.Settings.PathProjet
        dir = Path.Combine(dir, "Verifications_longitudinale.xml")
        If File.Exists(dir) Then
            GrdInfoVL.ReadXml(dir)
        End If
        ' The grid is read-only, so rows can only be added through ValidateAndInsertRow.
        GrdInfoVL.AllowEditing = False
    End Sub
    ''' <summary>
    ''' Returns True only when ChkTextEnc is checked and both text boxes are non-empty. When
    ''' unchecked it always returns False: Yes closes the form and No leaves it open, and neither
    ''' saves.
    ''' </summary>
    Private Function ValidateAndInsertRow() As Boolean

        ' Fields are checked in order, machine value then measure, and focus moves to the first
        ' empty one.
        If ChkTextEnc.Checked Then
            If TxtMMachine.Text = "" Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Entrez Valeur Machine", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Input Machine value", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
                TxtMMachine.Focus()
                Return False
            End If
            If TxtMesure.Text = "" Then
                If SettingsModule.Settings.UseFrench Then
                    MsgBox("Entrez Mesure Réelle", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                Else
                    MsgBox("Input Real measure", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
                End If
                TxtMesure.Focus()
                Return False
            End If
        Else
            Dim message As String = "Enregistrer dans TexteDocument ?"
            If Not SettingsModule.Settings.UseFrench Then message = "Record in TextDocument?"
            If MsgBox(message, MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.Yes Then
                Me.Close()
                System.GC.Collect()
                Return False
            Else
                Return False
            End If
        End If


        Dim filas As Row


        ' Inserting at index 1 places the newest entry directly below header row 0, so the grid
        ' lists entries newest first.
        filas = GrdInfoVL.Rows.Insert(1)

        GrdInfoVL.[Item](1, 1) = Now.ToString("dd/MM/yyyy HH:mm:ss")
        GrdInfoVL.[Item](1, 2) = "VIRTUEL"
        GrdInfoVL.[Item](1, 3) = TxtMMachine.Text
        GrdInfoVL.[Item](1, 4) = TxtMesure.Text
        If ChkCorrect.Checked Then
            GrdInfoVL.[Item](1, 5) = "VIRTUEL"
        Else
            GrdInfoVL.[Item](1, 5) = "NON VIRTUEL"
        End If
        ' With no coordinate set, columns 6 and 7 of the new row stay empty.
        If Not _currentCoordinate Is Nothing Then
            GrdInfoVL.[Item](1, 6) = _currentCoordinate.X
            GrdInfoVL.[Item](1, 7) = _currentCoordinate.Y
        End If
        Return True
    End Function
    Private Sub btnAnnuler_Click(ByVal sender As [Object], ByVal e As EventArgs) Handles btnAnnuler.Click
        Me.Close()
        System.GC.Collect()

    End Sub
    Private Sub TxtMMachine_KeyPress(ByVal sender As [Object], ByVal e As KeyPressEventArgs) Handles TxtMMachine.KeyPress
        ' Only digits and control keys such as Backspace get through, so a decimal point or minus
        ' sign cannot be typed here; TxtMesure has no such filter.
        If Not [Char].IsDigit(e.KeyChar) And Not [Char].IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub ButtextMMach_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtextMMach.Click
        OnScreenNumpadHelper.ShowNumpadFor(TxtMMachine, Nothing)
    End Sub

    Private Sub ButTextMR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButTextMR.Click
        OnScreenNumpadHelper.ShowNumpadFor(TxtMesure, Nothing)
    End Sub
End Class
End Namespace
