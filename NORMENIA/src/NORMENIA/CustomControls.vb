Namespace NORMENIA
Public Class CustomControls

#Region " Member Declarations "

#End Region

End Class

#Region " Subclass Vertical Bar Control "

''' <summary>
''' A Panel that draws its Value as a filled bar rising from the bottom edge, repainting whenever
''' Value or Color is set.
''' </summary>
Public Class VertBar
    Inherits Panel
    Private Const cMinValue As Integer = 0
    Private Const cMaxValue As Integer = 100
    ''' <summary>
    ''' Read as a share of cMaxValue; nothing is drawn unless it is above zero.
    ''' </summary>
    Private m_Value As Integer
    Private m_Color As Color

#Region " Implements "

    Public Property Value() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            m_Value = value
            Invalidate()
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
            Invalidate()
        End Set
    End Property

#End Region

#Region " Overrides "

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim rc As Rectangle = ClientRectangle
        Dim b As Brush

        ' With nothing to repaint, only the base Panel painting runs.
        If e.ClipRectangle.IsEmpty = True Then
            MyBase.OnPaint(e)
        Else

            Dim rect As New RectangleF(rc.X, rc.Y, rc.Width, rc.Height)

            If m_Value > 0 Then
                Dim dblRange As Double = cMaxValue
                ' The bar height scales with the control height, e.g. Value 50 on a 200-pixel-high
                ' panel gives 100 pixels, so intTop is 100 and the fill starts halfway down.
                Dim dblHeight As Double = m_Value / dblRange * Me.Height
                ' Get top of black area
                Dim intTop As Integer = Me.Height - CInt(dblHeight)
                ' Update Y value
                rc.Y = intTop
                Dim yRect As New Rectangle(rc.X, rc.Y, rc.Width, rc.Height)
                ' At 90 degrees the gradient runs vertically from the bar colour to the system
                ' control colour; the sigma bell shape with focus 1.0 sets how the two colours
                ' blend along that run.
                Dim gradientBrush As New Drawing2D.LinearGradientBrush(yRect, m_Color, System.Drawing.SystemColors.Control, 90.0F)
                gradientBrush.SetSigmaBellShape(1.0F)

                b = gradientBrush

                Using rgn As New Region(rc)
                    e.Graphics.FillRegion(b, rgn)
                End Using
                ' DrawRectangle covers one pixel more than the width, so shrinking it keeps the
                ' right border edge inside the panel.
                rc.Width -= 1
                ' The border uses 90% of each colour channel, e.g. red 200 becomes 180, giving a
                ' slightly darker outline than the fill.
                Using p As New Pen(Color.FromArgb(CInt((m_Color.R * 0.9)), CInt((m_Color.G * 0.9)), CInt((m_Color.B * 0.9))))
                    e.Graphics.DrawRectangle(p, rc)
                End Using
                b.Dispose()
            Else
                MyBase.OnPaint(e)
            End If
        End If
    End Sub

#End Region

End Class

#End Region

#Region " SubClass VertBarArray Collection Class "

''' <summary>
''' Keeps VertBar controls in order and adds each one to the host control, placing it by its
''' position in the list.
''' </summary>
Public Class VertBarArray
    Inherits CollectionBase
    Private ReadOnly _Control As Control

    Public Sub New(ByVal host As Control, ByVal NumVertBars As Integer)
        _Control = host

        'Generate Vertical bars off user-passed number of vertical bars
        For intLoopCount As Integer = 0 To NumVertBars - 1
            AddNewVertBar()
        Next intLoopCount
    End Sub

    Public Function AddNewVertBar() As VertBar
        Dim vbNewVertBar As New VertBar()
        ' The bar is added to the list before it is positioned, so Count - 1 below is the new
        ' bar's own index.
        Dim intIndex As Integer = List.Add(vbNewVertBar)

        _Control.Controls.Add(vbNewVertBar)
        ' Bars sit in slots of one sixteenth of the host width, offset by half a slot; a 320-pixel
        ' host puts bars at x = 10, 30, 50, each about 15 pixels wide.
        vbNewVertBar.Location = New System.Drawing.Point(CInt((_Control.Width / 16.0) * (Count - 1) + _Control.Width / 32.0), 30)
        vbNewVertBar.Size = New System.Drawing.Size(CInt((_Control.Width / 15.0) - (_Control.Width / 50.0)), _Control.Height - 48)
        Return vbNewVertBar
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As VertBar
        Get
            Return CType(List(Index), VertBar)
        End Get
    End Property

    ''' <summary>
    ''' Removes only the last bar, detaching it from the host before dropping it from the list; does
    ''' nothing when empty.
    ''' </summary>
    Public Sub Remove()
        If Count > 0 Then
            'Remove vertical bar on array
            _Control.Controls.Remove(Item(Count - 1))
            List.RemoveAt(Count - 1)
        End If
    End Sub
End Class
#End Region

#Region " SubClass LabelArray Collection Class "

''' <summary>
''' Builds numbered labels that line up beneath the bars, using the same slot spacing as
''' VertBarArray.
''' </summary>
Public Class LabelArray
    Inherits CollectionBase
    Private ReadOnly _Control As Control

    Public Sub New(ByVal host As Control, ByVal NumLabels As Integer)
        _Control = host

        'Generate Labels based of user-passed NumLabels
        For intLoopCount As Integer = 0 To NumLabels - 1
            AddNewLabel()
        Next intLoopCount
    End Sub

    Public Function AddNewLabel() As Control
        Dim lblNewLabel As New Label()
        Dim lblFont As New Font(ChrW(9), 6, FontStyle.Regular)
        Dim intIndex As Integer = List.Add(lblNewLabel)


        _Control.Controls.Add(lblNewLabel)
        ' Count is read after the add, so labels are numbered from 1.
        lblNewLabel.Text = Count.ToString
        lblNewLabel.AutoSize = False
        lblNewLabel.TextAlign = ContentAlignment.MiddleCenter
        Dim BarWidth = CInt(_Control.Width / 15.0)
        ' Labels sit 15 pixels above the host's bottom edge, below bars that end 18 pixels above
        ' it.
        lblNewLabel.Location = New System.Drawing.Point(CInt((_Control.Width / 16.0) * (Count - 1) + _Control.Width / 32.0), _Control.Height - 15)
        lblNewLabel.Size = New System.Drawing.Size(CInt((_Control.Width / 15.0 - _Control.Width / 50.0)), 12)
        lblNewLabel.ForeColor = Color.White
        lblNewLabel.Font = lblFont
        lblNewLabel.UseCompatibleTextRendering = True
        Return lblNewLabel
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Label
        Get
            Return CType(List(Index), Label)
        End Get
    End Property

    ''' <summary>
    ''' Like VertBarArray.Remove, only the newest label goes, and an empty list is left alone.
    ''' </summary>
    Public Sub Remove()
        If Count > 0 Then
            'Remove label on array
            _Control.Controls.Remove(Item(Count - 1))
            List.RemoveAt(Count - 1)
        End If
    End Sub

End Class
#End Region

End Namespace
