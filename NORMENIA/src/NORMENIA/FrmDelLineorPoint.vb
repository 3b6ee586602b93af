' Form that reports how many features one layer of a mobile cache holds and lets the user trim
' that layer to a chosen row count. The caller sets FeatureCache before showing it. Load counts
' the layer and preselects a keep count in the combo. The button passes that count to DeleteLine,
' which deletes the excess rows and saves them. The three check handlers set the two flags and
' close the form, so the caller reads the flags afterwards.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports Support

Namespace NORMENIA
Public Class FrmDelLineorPoint
    ''' <summary>
    ''' Exactly one flag is True after a delete choice; cancel leaves both False.
    ''' </summary>
    Friend DeleteLines As Boolean
    Friend DeleteWaypoints As Boolean
    Friend FeatureCache As MobileCache

    Private Sub ButCancel_CheckedChanged(sender As Object, e As EventArgs) Handles ButCancel.CheckedChanged
        DeleteLines = False
        DeleteWaypoints = False
        Me.Close()
    End Sub

    Private Sub ChkCreWpts_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCreWpts.CheckedChanged
        DeleteWaypoints = True
        DeleteLines = False
        Me.Close()
    End Sub

    Private Sub ChkCreLine_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCreLine.CheckedChanged
        DeleteWaypoints = False
        DeleteLines = True
        Me.Close()
    End Sub

    Private Function DeleteLine(nb As Integer) As Boolean
        Try
            Me.PB1.Visible = True
            ' Only the source whose name matches All_Layer_Name(3), ignoring case, is edited.
            For Each featureSource As FeatureSource In FeatureCache.FeatureSources
                If featureSource.Name.ToUpper = All_Layer_Name(3).ToUpper Then
                    Dim myQueryFilter As New QueryFilter("NAME IS NOT NULL")
                    Dim fd As FeatureDataTable = featureSource.GetDataTable(myQueryFilter, EditState.ArcGISEditFeature, Nothing)
                    Me.PB1.Value = 0
                    Me.PB1.Maximum = fd.Rows.Count

                    ' Walks downward from the last row to index nb, keeping rows 0 to nb-1. With
                    ' 1500 rows and nb 1000, rows 1499 to 1000 go (500 rows). Going backwards
                    ' keeps the lower indices unchanged while deleting.
                    For i As Integer = fd.Rows.Count - 1 To nb Step -1
                        Dim ft As FeatureDataRow = fd.Rows(i)
                        fd.Rows(i).Delete()
                        ' Stops Value from passing Maximum.
                        If Me.PB1.Value < Me.PB1.Maximum Then
                            Me.PB1.Value += 1
                        End If
                    Next
                    ' The deletions reach the cache only here, then AcceptChanges clears the
                    ' pending row states.
                    Dim DeletedCount As Integer = fd.SaveInFeatureSource()
                    fd.AcceptChanges()
                End If
            Next
            MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Finally
            Me.PB1.Value = 0
            Me.PB1.Visible = False
        End Try
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim NbLine As Integer
        Try
            For Each featureSource As FeatureSource In FeatureCache.FeatureSources
                If featureSource.Name.ToUpper = All_Layer_Name(3).ToUpper Then
                    NbLine = featureSource.GetFeatureCount()
                    LabNbLine.Text = NbLine.ToString
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "2025_022604", MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        End Try
        If NbLine = 0 Then
            Me.GrpDelLine.Enabled = False
        End If

        ' Counts from 100 to 599 match no case and leave the selection unchanged.
        Select Case NbLine
            Case Is > 1000
                CboNbLine.SelectedIndex = 0
            Case 600 To 1000
                CboNbLine.SelectedIndex = 2
            Case Is < 100
                CboNbLine.SelectedIndex = 5
        End Select
    End Sub

    Private Sub ButDelTransfertLine_Click(sender As Object, e As EventArgs) Handles ButDelTransfertLine.Click
        If CboNbLine.SelectedIndex < 0 Then Exit Sub
        ' The combo text is the number of rows to keep, not the number to delete.
        Dim NbLine As Integer = CInt(Int(CboNbLine.Text))
        Dim IsDelete As Boolean = DeleteLine(NbLine)
    End Sub

End Class
End Namespace
