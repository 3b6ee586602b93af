' Stand-in for the Windows event log reader (System.Diagnostics.Eventing.Reader, in System.Core):
' Mono's System.Core has no such types, so Form1's event view could not even load. Declared in
' this program's own source, these types take the place of System.Core's. They read the log
' through System.Diagnostics.EventLog (Mono keeps it in files when MONO_EVENTLOG_TYPE is
' local:<folder>; with no log there are no events). Written from the callers in
' AccelerometerManager (Form1.vb, UpdateEvents).

Imports System.Text.RegularExpressions

Namespace Global.System.Diagnostics.Eventing.Reader

    Friend Enum PathType
        LogName = 1
        FilePath = 2
    End Enum

    ''' <summary>
    ''' A log name and a query; of the query only the provider filter
    ''' *[System/Provider/@Name="..."] is read.
    ''' </summary>
    Friend Class EventLogQuery
        Friend ReadOnly Path As String
        Friend ReadOnly ProviderName As String

        Public Sub New(path As String, pathType As PathType, query As String)
            Me.Path = path
            Dim match As Match = Regex.Match(If(query, ""), "@Name\s*=\s*[""']([^""']*)[""']")
            If match.Success Then ProviderName = match.Groups(1).Value
        End Sub
    End Class

    ''' <summary>
    ''' One entry of the log.
    ''' </summary>
    Friend Class EventRecord
        Implements IDisposable

        Private ReadOnly _message As String

        Friend Sub New(entry As EventLogEntry)
            TimeCreated = entry.TimeGenerated
            LevelDisplayName = entry.EntryType.ToString()
            _message = entry.Message
        End Sub

        Public ReadOnly Property TimeCreated As Date?
        Public ReadOnly Property LevelDisplayName As String

        Public Function FormatDescription() As String
            Return _message
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Reads the entries of the query's log written by its provider, oldest first.
    ''' </summary>
    Friend Class EventLogReader
        Implements IDisposable

        Private ReadOnly _records As New Queue(Of EventRecord)

        Public Sub New(eventQuery As EventLogQuery)
            ' No log yet (nothing has written to it): no records.
            If Not EventLog.Exists(eventQuery.Path) Then Return
            Using log As New EventLog(eventQuery.Path)
                For Each entry As EventLogEntry In log.Entries
                    If eventQuery.ProviderName Is Nothing OrElse entry.Source = eventQuery.ProviderName Then
                        _records.Enqueue(New EventRecord(entry))
                    End If
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The next entry, or Nothing after the last one.
        ''' </summary>
        Public Function ReadEvent() As EventRecord
            If _records.Count = 0 Then Return Nothing
            Return _records.Dequeue()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _records.Clear()
        End Sub
    End Class

End Namespace
