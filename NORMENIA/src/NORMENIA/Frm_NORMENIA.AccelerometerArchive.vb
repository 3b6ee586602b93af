' Moves the oldest accelerometer file out of its archive folder into a folder whose path is that
' folder's path with a suffix appended, and shows or hides the power button by the machine's
' power-line status. ArchiveOldestFile lists matching files through the fast enumerator and passes
' it progress and error callbacks, whose handlers here do nothing. The two methods share no state.
Imports System.Data.SqlClient
Imports Microsoft.Win32.TaskScheduler
Imports System.IO
Imports NORMENIA.modGeneral
Imports System.Drawing.Printing
Imports Rebex
Imports System.Media
Imports System.Text
Imports CodeProject
Imports Support

Namespace NORMENIA
Partial Public Class Frm_NORMENIA
    Inherits Form

    Private Sub ArchiveOldestFile()
        Try
            If SettingsModule.Settings.UseAccelerometer Then

                Dim accDir As String = Path.Combine(SettingsModule.Settings.ArchDir, ResourceStrings.GetString(36919))
                Dim dirmsg As IEnumerable(Of FileData) = CodeProject.FastDirectoryEnumerator.GetFiles(accDir, ResourceStrings.GetString(37877), SearchOption.TopDirectoryOnly, Sub(CurrentVal As Int32, MaxVal As Int32) OnEnumerationProgress(CurrentVal, MaxVal), Sub(dir As String) OnEnumerationError(dir))
                ' With fewer than three matching files nothing moves, so at least two files always
                ' stay; with three, the oldest goes and two remain.
                If dirmsg.Count() < 3 Then
                    Exit Sub
                End If
                If Directory.Exists(accDir) Then
                    ' Sorting newest-first and taking the last element yields the file with the
                    ' oldest LastWriteTime; the folder is enumerated a second time here.
                    Dim lastfilemsg As FileData = CodeProject.FastDirectoryEnumerator.GetFiles(accDir, ResourceStrings.GetString(37877), SearchOption.TopDirectoryOnly, Sub(CurrentVal As Int32, MaxVal As Int32) OnEnumerationProgress(CurrentVal, MaxVal), Sub(dir As String) OnEnumerationError(dir)).OrderByDescending(Function(c As FileData) c.LastWriteTime).LastOrDefault

                    If lastfilemsg Is Nothing Then
                        Exit Sub
                    Else
                        Dim lastfilemsgpath As String = lastfilemsg.Path
                        ' The target path is plain string concatenation, not Path.Combine, so the
                        ' suffix text alone decides where it lands.
                        If Directory.Exists(accDir & ResourceStrings.GetString(64939)) = False Then
                            Dim dirinfo2 = System.IO.Directory.CreateDirectory(accDir & ResourceStrings.GetString(64939))
                        End If
                        ' The file keeps its name; any failure, such as a same-named file already
                        ' at the target, falls into the empty Catch and the file stays put.
                        IO.File.Move(lastfilemsgpath, System.IO.Path.Combine(accDir & ResourceStrings.GetString(64939), System.IO.Path.GetFileName(lastfilemsgpath)))

                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Error callback for the enumerator; a directory it reports is ignored.
    ''' </summary>
    Private Sub OnEnumerationError(dir As String)
    End Sub

    Private Sub UpdatePowerButtonVisibility()
        ' Offline means running on battery; Online and Unknown both hide the button, and so does a
        ' status that can't be read (Mono doesn't implement it).
        Try
            Select Case SystemInformation.PowerStatus.PowerLineStatus
                Case PowerLineStatus.Offline
                    ButPower.Visible = True
                Case Else
                    ButPower.Visible = False
            End Select
        Catch ex As NotImplementedException
            ButPower.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Progress callback for the enumerator; it receives the counts but shows nothing.
    ''' </summary>
    Private Sub OnEnumerationProgress(CurrentVal As Int32, MaxVal As Int32)
    End Sub

End Class
End Namespace
