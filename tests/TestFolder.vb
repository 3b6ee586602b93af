Imports System.IO

''' <summary>
''' A new empty folder under the system temp folder for one test's files.
''' </summary>
Public Module TestFolder
    Public Function NewFolder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "normenia-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        Return path
    End Function

    ''' <summary>
    ''' Runs the action while a timer closes every window that opens on this thread, such as a
    ''' message box, and returns the titles of the windows it closed.
    ''' </summary>
    Public Function CloseDialogsDuring(action As Action) As List(Of String)
        Dim closed As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           closed.Add(form.Text)
                                           form.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function
End Module
