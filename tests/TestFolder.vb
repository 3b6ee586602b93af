Imports System.IO

' Windows Forms under Mono keeps one state per process (open forms, settings): the tests run one
' at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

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
    ''' Runs the action while a timer closes every window that it opens, such as a message box, and
    ''' returns the titles of the windows it closed. Windows open before are left alone.
    ''' </summary>
    Public Function CloseDialogsDuring(action As Action) As List(Of String)
        Dim closed As New List(Of String)
        Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If before.Contains(form) Then Continue For
                                           closed.Add(form.Text)
                                           form.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return closed
    End Function

    ''' <summary>
    ''' Stops a closed main window's poll of the positions received by IP: its timer goes on ticking
    ''' and would take the positions meant for a window opened after it.
    ''' </summary>
    Public Sub StopReceivePolling(main As NORMENIA.Frm_NORMENIA)
        CType(GetType(NORMENIA.Frm_NORMENIA).GetProperty("_timerTransfertIP", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), Timer).Stop()
    End Sub
End Module
