Namespace NORMENIA
Public Class AlphaPanel
    Inherits Panel
    ''' <summary>
    ''' Extended window style flag OR-ed into CreateParams so Windows paints sibling windows beneath
    ''' this panel before it, letting them show through.
    ''' </summary>
    Private Const WS_EX_TRANSPARENT As Integer = &H20
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Left empty so the default background fill never covers what lies beneath.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using solidBrushObj As New SolidBrush(Color.Transparent)
            e.Graphics.FillRectangle(solidBrushObj, New Rectangle(0, 0, Me.Width, Me.Height))
        End Using
    End Sub
End Class
End Namespace
