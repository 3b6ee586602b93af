' Shows one on-screen numpad form just above a text box. The module keeps that form and its target
' box between calls, so a repeated request for the same box only moves the form. DisposeNumpad
' releases the form, and the next ShowNumpadFor call creates a new one.
Namespace Support
Module OnScreenNumpadHelper
    Private frmOnScreenNumpad As NORMENIA.frmOnScreenNumpad
    Private numpadTarget As TextBox

    Public Sub ShowNumpadFor(ByVal txtBox As TextBox, Optional ByVal Par As Object = Nothing)
        ' The form is bound to one text box; it is rebuilt when a different box is requested, otherwise only repositioned.
        If frmOnScreenNumpad Is Nothing OrElse numpadTarget IsNot txtBox Then
            If frmOnScreenNumpad IsNot Nothing Then frmOnScreenNumpad.Dispose()
            frmOnScreenNumpad = New NORMENIA.frmOnScreenNumpad(txtBox)
            numpadTarget = txtBox
        End If
        If Not Par Is Nothing Then
            ' Par is read late-bound through HWnd, so any object that exposes that member can
            ' become the numpad's parent window.
            SetParent(frmOnScreenNumpad.Handle, Par.HWnd)
        End If
        With frmOnScreenNumpad
            .Location = txtBox.PointToScreen(txtBox.Location)
            .Top = frmOnScreenNumpad.Top - (frmOnScreenNumpad.Height + txtBox.Top + 8)
            .Left = frmOnScreenNumpad.Left - (txtBox.Left + ((frmOnScreenNumpad.Width / 2) - (txtBox.Width / 2)))
            .TopMost = True
            .Show()
        End With
    End Sub

    Public Sub DisposeNumpad()
        ' This needs an earlier ShowNumpadFor; calling it first, or twice in a row, disposes
        ' Nothing and throws NullReferenceException.
        frmOnScreenNumpad.Dispose()
        frmOnScreenNumpad = Nothing
    End Sub

    Declare Function SetParent Lib "user32.dll" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr

End Module
End Namespace
