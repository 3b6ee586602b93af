' Dialog for setting the map's rotation: a manual angle moved in 5-degree steps within -180 to
' 180, an automatic-rotation switch, and an automatic-rotation frequency. Settings are stored
' through SettingsModule.Settings. A nonzero manual angle is stored as text in AngleRot.rot,
' inside the folder formed by combining PathProjet and LastOpen. _rotationMap must be assigned
' before the form loads, because Load and the handlers use it directly. ChkRotate and
' ChkVoirButSurMap are kept mutually exclusive, since checking either one clears the other.
Imports System.IO
Imports Support

Namespace NORMENIA
Public Class FrmRotation
    Friend _rotationMap As ESRI.ArcGIS.Mobile.WinForms.Map

    Private Sub btnPlus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        ' The bound is checked before stepping, so 175 becomes 180 and 180 stays put; Val reads
        ' text that is not a number as 0.
        If Val(LabRotation.Text) < 180 Then
            LabRotation.Text = (Val(LabRotation.Text) + 5).ToString
            Try
                _rotationMap.RotationAngle = Val(LabRotation.Text)
                _rotationMap.Invalidate()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnMoins_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoins.Click
        ' Same bound on the low side: -175 becomes -180 and then stops.
        If Val(LabRotation.Text) > -180 Then
            LabRotation.Text = (Val(LabRotation.Text) - 5).ToString
            Try
                _rotationMap.RotationAngle = Val(LabRotation.Text)
                Try
                    _rotationMap.Invalidate()
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        LabRotation.Text = "0"
        _rotationMap.RotationAngle = 0
        Try
            _rotationMap.Invalidate()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
        GC.Collect()
    End Sub

    Private Sub ChkRotate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkRotate.CheckedChanged
        ' Manual stepping is disabled while automatic rotation is on.
        btnMoins.Enabled = Not (ChkRotate.Checked)
        btnPlus.Enabled = Not (ChkRotate.Checked)
        If ChkRotate.Checked Then
            LabRotation.Text = "0"
            _rotationMap.RotationAngle = 0
            Try
                _rotationMap.Refresh()
            Catch ex As Exception
            End Try

        End If

        If ChkRotate.Checked Then
            ' Clearing this box raises its own CheckedChanged event, which does nothing here
            ' because that box is now unchecked.
            If ChkVoirButSurMap.Checked Then ChkVoirButSurMap.Checked = Not (ChkRotate.Checked)
        End If
    End Sub

    Private Sub FrmRotation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked to a different value fires ChkRotate_CheckedChanged, which resets the
        ' angle to 0 and disables the step buttons.
        ChkRotate.Checked = SettingsModule.Settings.RotationAuto
        If Not ChkRotate.Checked Then
            Dim filePath As String = SettingsModule.Settings.LastOpen
            filePath = Path.Combine(SettingsModule.Settings.PathProjet, filePath)
            filePath = Path.Combine(filePath, "AngleRot.rot")
            If File.Exists(filePath) Then
                Dim sLine As String = ""
                Using sr As StreamReader = New StreamReader(filePath)
                    sLine = sr.ReadLine()
                    sr.Close()
                End Using
                Try
                    ' Only the label takes the stored angle here; the map's RotationAngle is not
                    ' set from the file.
                    If sLine <> "" Then LabRotation.Text = sLine
                Catch ex As Exception
                End Try
            Else
                _rotationMap.RotationAngle = 0
            End If
        End If

        ChkVoirButSurMap.Checked = SettingsModule.Settings.SeeRotationBut
        ' The frequency is held at a minimum of 3 and saved straight away, so a stored 1 becomes
        ' 3.
        If SettingsModule.Settings.FreqRotation < 3 Then
            SettingsModule.Settings.FreqRotation = 3
            SettingsModule.Settings.Save()
        End If
        LabFreqRot.Text = SettingsModule.Settings.FreqRotation.ToString

    End Sub

    Private Sub ButSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButSave.Click
        ' In manual mode with ChkVoirButSurMap checked, the map is returned to 0 degrees.
        If Not ChkRotate.Checked AndAlso ChkVoirButSurMap.Checked Then
            _rotationMap.RotationAngle = 0
        End If
        SettingsModule.Settings.RotationAuto = ChkRotate.Checked
        SettingsModule.Settings.FreqRotation = CInt(Val(LabFreqRot.Text))
        SettingsModule.Settings.SeeRotationBut = ChkVoirButSurMap.Checked
        SettingsModule.Settings.Save()
        Dim x As Boolean = SaveRotation()
        Me.Close()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Any old file is deleted first and a new one is written only for a nonzero angle. A 0 angle
    ''' therefore leaves no file, and the next Load sets the map to 0. Exceptions are swallowed and
    ''' True is returned in every case.
    ''' </summary>
    Private Function SaveRotation() As Boolean
        Try
            Dim filePath As String = SettingsModule.Settings.LastOpen
            filePath = Path.Combine(SettingsModule.Settings.PathProjet, filePath)
            filePath = Path.Combine(filePath, "AngleRot.rot")
            If File.Exists(filePath) Then File.Delete(filePath)

            If Math.Abs(Val(LabRotation.Text)) > 0 Then
                Using sw As StreamWriter = File.CreateText(filePath)
                    sw.WriteLine(LabRotation.Text)
                    sw.Close()
                End Using
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function

    Private Sub ButLessTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButLessTime.Click
        ' This uses the same lower limit of 3 that Load enforces; ButMoreTime has no upper limit.
        If Val(LabFreqRot.Text) > 3 Then LabFreqRot.Text = (Val(LabFreqRot.Text) - 1).ToString
    End Sub

    Private Sub ButMoreTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButMoreTime.Click
        LabFreqRot.Text = (Val(LabFreqRot.Text) + 1).ToString
    End Sub

    Private Sub ChkVoirButSurMap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkVoirButSurMap.CheckedChanged
        If ChkVoirButSurMap.Checked AndAlso ChkRotate.Checked Then ChkRotate.Checked = False
    End Sub
End Class
End Namespace
