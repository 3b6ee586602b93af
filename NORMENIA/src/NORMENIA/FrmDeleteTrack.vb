' Lets the user purge old track records from a mobile feature cache. Load presets the date picker
' to fifteen days before now. The delete button asks for confirmation, then passes the chosen date
' as dd/MM/yyyy text to the deletion routine, which parses it back into a cutoff. Every feature
' source named TrackOfProfessional (case-insensitive) is scanned, rows dated before the cutoff are
' deleted, and the changes are saved.
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports Microsoft.Win32
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching
Imports Support

Namespace NORMENIA
Public Class FrmDeleteTrack
    Private _MobileCache As MobileCache
    Public Sub New(ByVal mobileCache As MobileCache)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If mobileCache Is Nothing Then
            ' Rejecting a null cache here keeps the deletion loop from failing later on a missing
            ' cache.
            Throw New ArgumentNullException("MobileCache")
        End If
        _MobileCache = mobileCache
    End Sub

    Private Sub FrmDeleteTrack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        Dim d As DateTime = Now
        d = d.AddDays(-15)
        DateStart.Value = d

    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' The text keeps only the day, so the cutoff becomes midnight of that day. Rows dated on
        ' the chosen day itself are therefore kept. Invariant culture makes the ParseExact call
        ' below read the same format back.
        Dim dd As String = CDate(DateStart.Value).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        If MsgBox(LocalizedStrings.Deletetrack & " " & dd & ". " & LocalizedStrings.Continuer, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, SettingsModule.Settings.NORMENIA_Version) = MsgBoxResult.Yes Then

            DeleteTrackFeatures(dd)


        End If


    End Sub
    Private Function DeleteTrackFeatures(ByVal DateFrom As String) As Boolean
        Try
            Dim cutoff As DateTime = DateTime.ParseExact(DateFrom, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

            For Each fsource As FeatureSource In _MobileCache.FeatureSources
                If fsource.Name.ToUpper = "TrackOfProfessional".ToUpper Then

                    Dim l As FeatureDataTable = fsource.GetDataTable(Nothing, Nothing, Nothing)
                    PB1.Value = 0
                    PB1.Maximum = l.Rows.Count
                    Dim r As FeatureDataRow
                    ' Walks from the last row so the remaining indexes stay valid if a delete
                    ' removes a row from the collection.
                    For i As Integer = l.Rows.Count - 1 To 0 Step -1
                        r = l.Rows(i)
                        ' Rows without a DateStruct column, or with a null value, are never
                        ' deleted.
                        If r.FeatureSource.Columns.IndexOf("DateStruct") >= 0 Then
                            If IsDBNull(r("DateStruct")) = False Then
                                Select Case CDate(r("DateStruct"))

                                    Case Is < cutoff
                                        l.Rows(i).Delete()
                                End Select

                            End If
                        End If
                        ' Guards against pushing the progress value past its maximum.
                        If PB1.Value < PB1.Maximum Then
                            PB1.Value += 1
                        End If
                    Next
                    l.SaveInFeatureSource()

                    ' Runs after saving, because AcceptChanges clears the deleted-row state that
                    ' the save depends on.
                    l.AcceptChanges()
                End If
            Next

            MsgBox(LocalizedStrings.operationTerminee, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, SettingsModule.Settings.NORMENIA_Version)
        Finally
            ' Resets the progress bar whether the purge succeeded or failed.
            PB1.Value = 0
        End Try


    End Function
    Private Sub btnQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuitter.Click
        Me.Close()
        GC.Collect()
    End Sub
End Class
End Namespace
