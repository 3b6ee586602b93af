' Shows the photo file at _photoPath and lets the user close it or delete the file. The Bitmap
' made on load is taken off the picture box and disposed before the form closes or the file is
' deleted.
Imports System.IO
Namespace NORMENIA
Public Class FrmSeePhoto
    ''' <summary>
    ''' The caller must set this before the form loads, because Load opens the file at this path.
    ''' </summary>
    Friend _photoPath As String

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        Me.Close()
        GC.Collect() 'Release Resources
    End Sub

    Private Sub FrmSeePhoto_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim shownImage As Image = PictPhoto.Image
        If shownImage IsNot Nothing Then
            PictPhoto.Image = Nothing
            shownImage.Dispose()
        End If
    End Sub

    Private Sub FrmSeePhoto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictPhoto.Image = New Bitmap(_photoPath)
        GC.Collect() 'Release Resources
    End Sub

    Private Sub ButDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButDelete.Click
        Dim shownImage As Image = PictPhoto.Image
        PictPhoto.Image = Nothing
        ' Disposing the bitmap releases its lock on the file, which would otherwise make
        ' File.Delete fail.
        If shownImage IsNot Nothing Then shownImage.Dispose()
        PictPhoto.Dispose()
        GC.Collect() 'Release Resources
        If (System.IO.File.Exists(_photoPath)) Then
            Try
                File.Delete(_photoPath)
            Catch ex As Exception
                ' A failed delete is only reported, and the form still closes.
                MsgBox(ex.Message, vbInformation, "Fotografia")
            End Try
        End If
        Me.Close()
        GC.Collect() 'Release Resources
    End Sub
End Class
End Namespace
