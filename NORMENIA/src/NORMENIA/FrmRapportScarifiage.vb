' Computes the length and buffered area of a track log over a chosen weekday and hour window, and
' shows them on the form. The constructor keeps the track log feature source, and the Calculate
' button reads its rows, keeps those whose DATETIME falls in the window from getdebut, and joins
' their Longitude/Latitude into one polyline. Buffer size and start date live in My.Settings and
' are saved and redisplayed after each edit. Load fills the hour lists that Calculate reads, so it
' must run first.
Imports ESRI.ArcGIS.Mobile
Imports ESRI.ArcGIS.Mobile.Geometries
Imports ESRI.ArcGIS.Mobile.FeatureCaching

Namespace NORMENIA
Public Class FrmRapportScarifiage
    Private m_Tracklogfeaturesource As FeatureSource

    Public Sub New(ByVal tracklogFeatureSource As FeatureSource)
        m_Tracklogfeaturesource = tracklogFeatureSource
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ShowStartDate()
        ShowBufferSize()
    End Sub

    Private Sub ShowStartDate()
        ' The start date is stored as ticks, which btnReset writes from DateTime.Now.
        lblStartDate.Text = New DateTime(My.Settings.rapportScarifiageStartDate).ToString("yyyy-MM-dd")
    End Sub

    Private Sub ShowBufferSize()
        lblBufferSize.Text = My.Settings.rapportScarifiageBufferSize.ToString & " m"
    End Sub

    Private Sub btnEditBufferSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditBufferSize.Click
        Dim frmnum As New FrmNumericInput
        frmnum.ShowDialog(Me)
        ' The entered value is divided by 10, so typing 25 stores 2.5 m.
        My.Settings.rapportScarifiageBufferSize = frmnum.Value / 10
        My.Settings.Save()
        ShowBufferSize()
    End Sub


    Private Sub FrmRapportScarifiage_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Dropping the reference on close keeps the form from holding the feature source.
        m_Tracklogfeaturesource = Nothing
    End Sub

    Private Sub btnAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnuler.Click
        Me.Close()
    End Sub

    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim polyline2 As New Polyline
            ' Hour list indices 0 to 23 become hours 1 to 24 through the +1.
            Dim datedebut As Date = getdebut(CboDebut.SelectedIndex, CboHDeb.SelectedIndex + 1)
            Dim datefin As Date
            Dim BadTimeArray As New ArrayList
            Dim fdt As FeatureDataTable = m_Tracklogfeaturesource.GetDataTable
            ' Without RadFin the end is this time tomorrow, so every point from the start onward
            ' is taken.
            datefin = Now.AddDays(1)
            If RadFin.Checked Then datefin = getdebut(CboFin.SelectedIndex, cbohFin.SelectedIndex + 1)
            For Each drvw As FeatureDataRow In fdt.Rows
                Dim mydateout As DateTime
                ' Rows whose DATETIME does not parse are skipped without notice.
                If Not DateTime.TryParse(drvw("DATETIME"), mydateout) Then
                    Continue For
                End If
                ' Both bounds are inclusive.
                If Not (mydateout >= datedebut And mydateout <= datefin) Then Continue For
                ' AndAlso keeps the string comparison away from DBNull values, and rows marked
                ' "IN" are left out only while the box is checked.
                If (ChkuseModuleSca.Checked) AndAlso (Not IsDBNull(drvw("SCA")) AndAlso drvw("SCA") = "IN") Then
                    Continue For
                End If
                Dim newcoord As New Coordinate(drvw("Longitude"), drvw("Latitude"))
                polyline2.AddCoordinate(newcoord)
                ' Timestamps are kept in row order for getOffTime.
                Dim ret = BadTimeArray.Add(drvw("DATETIME"))
            Next
            ' Throwing here sends an empty or invalid line to the Catch, which shows 0 m and 0 ha.
            If polyline2.IsEmpty OrElse (Not polyline2.IsValid) Then
                Throw New Exception
            Else
                If BadTimeArray.Count > 2 Then
                    If My.Settings.UseFrench Then
                        Dim retme As MsgBoxResult = MsgBox("Veuillez vérifier les enregistrements aux dates suivantes svp :" & vbCrLf & getOffTime(BadTimeArray))
                    Else
                        MsgBox("Please verify records at this time :" & vbCrLf & getOffTime(BadTimeArray))
                    End If
                End If
                Dim length As Double = polyline2.Length
                ' Uses the length in metres, before any km change: 1500 m with a 2.5 m buffer
                ' gives 1500 × 5 / 10000 = 0.75 ha.
                Dim areaz As Double = polyline2.Length * My.Settings.rapportScarifiageBufferSize * 2 / 10000
                ' Above 1000 m the value is shown in km, so 1500 becomes 1.50 km.
                If length > 1000 Then
                    length = length / 1000
                    lblLength.Text = length.ToString("n02") & " km"
                Else
                    lblLength.Text = length.ToString("n02") & " m"
                End If

                lblArea.Text = areaz.ToString("n") & " ha"
            End If
        Catch ex As Exception
            lblLength.Text = "0 m"
            lblArea.Text = "0 ha"
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' For each entry after the first, subtracts it from the entry before and adds the difference
    ''' to the sum when under five minutes. Returns the sum as text, an empty string if anything
    ''' throws, and Nothing when there are two entries or fewer.
    ''' </summary>
    Private Function getOffTime(ByVal BadTimeArray As ArrayList) As String
        If BadTimeArray.Count > 2 Then
            Dim Currentdate As Date
            Dim Nextdate As Date
            Dim timeoff As TimeSpan
            Dim sum As TimeSpan
            Try
                For i = 0 To (BadTimeArray.Count - 1)
                    If i > 0 Then
                        ' A failed TryParse leaves DateTime.MinValue in the output.
                        Date.TryParse(BadTimeArray(i - 1), Nextdate)
                        Dim ret2 As Boolean = Date.TryParse(BadTimeArray(i), Currentdate)
                        timeoff = Nextdate.Subtract(Currentdate)
                        If (timeoff.TotalMinutes < 5) Then
                            sum = sum.Add(timeoff)
                        End If
                    End If
                Next
                getOffTime = sum.ToString
            Catch ex As Exception
                getOffTime = ""
            End Try
        End If
        Return getOffTime
    End Function
    ''' <summary>
    ''' Shifts today by (x − today's DayOfWeek) days, then to hour y on the hour. On a Wednesday,
    ''' x = 2 and y = 6 give Tuesday 06:00. y = 24 rolls to 00:00 of the next day.
    ''' </summary>
    Private Function getdebut(ByVal x As Integer, ByVal y As Integer) As DateTime
        Dim datedebut As DateTime
        Try
            datedebut = Now.Date

            ' DayOfWeek counts Sunday as 0, so a list index above today's weekday gives a date
            ' later this week.
            datedebut = datedebut.AddDays(x - Now.DayOfWeek)

            datedebut = datedebut.AddHours(y)
            getdebut = datedebut

        Catch ex As Exception
            ' If the date arithmetic throws, falls back to eight hours before now.
            getdebut = now.AddHours(-8)
        End Try
        Return getdebut
    End Function

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        My.Settings.rapportScarifiageStartDate = DateTime.Now.Ticks
        My.Settings.Save()
        ShowStartDate()
    End Sub

    Private Sub FrmRapportScarifiage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Matching the index to today's DayOfWeek makes getdebut start from today.
        CboDebut.SelectedIndex = Now.DayOfWeek
        CboFin.SelectedIndex = Now.DayOfWeek
        For i As Integer = 1 To 24
            Dim ret = cbohDeb.Items.Add(i)
            Dim retF = cbohFin.Items.Add(i)
        Next
        ' Index 0 means 01:00, and index 23 means hour 24, which is midnight of the next day.
        cbohDeb.SelectedIndex = 0
        cbohFin.SelectedIndex = 23
        ' Without the Bluetooth sensor the box is cleared and locked, so the SCA filter never
        ' applies.
        If My.Settings.UseBluetoothSensor Then
            ChkuseModuleSca.Checked = True
        Else
            ChkuseModuleSca.Checked = False
            ChkuseModuleSca.Enabled = False
        End If
    End Sub

    Private Sub ChkuseModuleSca_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkuseModuleSca.CheckedChanged

    End Sub
End Class
End Namespace
