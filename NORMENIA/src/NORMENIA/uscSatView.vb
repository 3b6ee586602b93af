' A user control that shows the GPS satellites in view as 15 vertical signal bars with ID labels,
' plus a count of satellites and the HDOP. Connection events refill a shared satellite list under
' a lock, and a timer tick later reads that list and redraws everything. The bar and label arrays
' are created on Load, and UpdateView indexes them on each tick. ColorFromAhsb turns each bar's
' signal level into a hue.
Imports System.Drawing.Drawing2D
Imports ESRI.ArcGIS.Mobile.Gps

Namespace NORMENIA
Public Class uscSatView

    Dim vertBars As VertBarArray
    Dim labels As LabelArray
    Public WithEvents Connection As GpsConnection

    ''' <summary>
    ''' Written by the GPS event handler and read by the timer tick, so every access locks on the
    ''' list itself.
    ''' </summary>
    Private SatList As Generic.List(Of Satellite) = New Generic.List(Of Satellite)

#Region "Constructors"

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region

    Private Sub SetLabelText(ByVal control As Label, ByVal value As String)
        control.Text = value
    End Sub

    Private Sub uscSatView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        vertBars = New VertBarArray(Me, 15)
        labels = New LabelArray(Me, 15)
    End Sub

    ''' <summary>
    ''' Clears before refilling, so when SatellitesInView is Nothing the list ends up empty rather
    ''' than stale.
    ''' </summary>
    Private Sub UpdateSatListSource() Handles Connection.GpsChanged, Connection.GpsClosed, Connection.GpsOpened, Connection.GpsError
        SyncLock SatList
            SatList.Clear()
            If Connection.SatellitesInView IsNot Nothing Then
                SatList.AddRange(Connection.SatellitesInView)
            End If
        End SyncLock
    End Sub

    Private Sub UpdateView() Handles timerRefresh.Tick
        Try
            If Connection Is Nothing Then Exit Sub
            ' Keeps only the first entry for each satellite Id, so a repeated Id fills just one
            ' bar.
            Dim CountedSatList As Generic.List(Of Satellite) = New Generic.List(Of Satellite)
            Dim NbSat As Integer
            Dim HDOP As Double = 0.0
            SyncLock SatList
                For Each sat As Satellite In SatList
                    ' only count a satellite once
                    If Not CountedSatList.Any(Function(s) s.Id = sat.Id) Then
                        CountedSatList.Add(sat)
                    End If
                Next
            End SyncLock

            HDOP = Connection.HorizontalDilutionOfPrecision

            ' Only satellites with a signal strength above zero are counted, while the bars also
            ' show zero-strength ones.
            lblNbSat.Text = CountedSatList.Where(Function(s) s.SignalStrength > 0).Count.ToString()
            lblHdop.Text = Math.Round(HDOP, 1).ToString(System.Globalization.CultureInfo.InvariantCulture)

            For i As Integer = 0 To labels.Count - 1
                Dim sig As Int16 = 0
                Dim rel As Single = 0.0
                Dim sat As String = ""
                ' Slots beyond the list keep a zero bar, empty text and a light grey background.
                Dim labelColor As Color = Color.FromArgb(200, 200, 200)
                If CountedSatList.Count > i Then
                    ' Strength is scaled against 40 and capped at 1: 30 gives 0.75 and sig 75,
                    ' while 50 gives 1.0 and sig 100.
                    rel = CSng(Math.Min(CountedSatList(i).SignalStrength / 40.0, 1.0))
                    sig = CShort(rel * 100)
                    NbSat = CountedSatList(i).Id
                    sat = NbSat.ToString()
                    labelColor = Color.FromArgb(60, 60, 60)
                End If
                vertBars(i).Value = sig
                ' Hue runs from 0 at no signal (red) to 110 at full signal (green).
                vertBars(i).Color = ColorFromAhsb(255, CSng(sig * 1.1), 0.8, 0.6)
                labels(i).BackColor = labelColor
                ' Label text is set through Invoke when this runs off the control's thread.
                If labels(i).InvokeRequired Then
                    Dim d As New LabelTextSetter(AddressOf SetLabelText)
                    labels(i).Invoke(d, New Object() {labels(i), sat})
                Else
                    labels(i).Text = sat
                End If
            Next
        Catch ex As Exception
            ' Ignore
        End Try
    End Sub

    Private Delegate Sub LabelTextSetter(ByVal control As Label, ByVal value As String)

    ''' <summary>
    ''' Converts hue in degrees, with saturation and brightness from 0 to 1, to RGB.
    ''' </summary>
    Public Shared Function ColorFromAhsb(ByVal a As Int32, ByVal h As Single, ByVal s As Single, ByVal b As Single) As Color
        If 0 = s Then
            Return Color.FromArgb(a, Convert.ToInt32(b * 255), Convert.ToInt32(b * 255), Convert.ToInt32(b * 255))
        Else
            Dim fMax, fMid, fMin As Single
            Dim iSextant As Integer
            Dim r, g, bb As Int32

            If 0.5 < b Then
                fMax = b - (b * s) + s
                fMin = b + (b * s) - s
            Else
                fMax = b + (b * s)
                fMin = b - (b * s)
            End If

            ' The sextant is taken before the hue wraps. Hue 110 gives sextant 1, and h becomes
            ' 110/60 − 2 ≈ −0.17. With s 0.8 and b 0.6, fMax is 0.92 and fMin is 0.28, so fMid ≈
            ' 0.39, giving RGB (99, 235, 71).
            iSextant = CInt(Math.Floor(h / 60.0F))
            If 300.0 <= h Then
                h -= 360.0
            End If
            h /= 60.0
            h -= 2.0 * CSng(Math.Floor(((iSextant + 1.0) Mod 6) / 2.0))
            If 0 = iSextant Mod 2 Then
                fMid = (h * (fMax - fMin)) + fMin
            Else
                fMid = fMin - (h * (fMax - fMin))
            End If

            r = Convert.ToInt32(fMax * 255)
            g = Convert.ToInt32(fMid * 255)
            bb = Convert.ToInt32(fMin * 255)

            ' Case Else covers sextant 0 and hue 360 (sextant 6). Because 360 wraps to h = 0, it
            ' comes out as pure red, the same as hue 0.
            Select Case iSextant
                Case 1
                    Return Color.FromArgb(a, g, r, bb)
                Case 2
                    Return Color.FromArgb(a, bb, r, g)
                Case 3
                    Return Color.FromArgb(a, bb, g, r)
                Case 4
                    Return Color.FromArgb(a, g, bb, r)
                Case 5
                    Return Color.FromArgb(a, r, bb, g)
                Case Else
                    Return Color.FromArgb(a, r, g, bb)
            End Select
        End If
    End Function

#Region "Event handlers"

    Private Sub uscSatView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

#End Region
End Class
End Namespace
