Imports System.Collections.Generic
Imports System.IO

Namespace CodeProject

''' <summary>
''' One file found by FastDirectoryEnumerator.GetFiles.
''' </summary>
Public Class FileData

    ''' <summary>Full path of the file.</summary>
    Public ReadOnly Path As String

    ''' <summary>Last write time, local time.</summary>
    Public ReadOnly LastWriteTime As DateTime

    Friend Sub New(ByVal info As FileInfo)
        Path = info.FullName
        LastWriteTime = info.LastWriteTime
    End Sub

End Class

''' <summary>
''' Lists the files of a folder (and of its subfolders with SearchOption.AllDirectories) that
''' match a pattern such as "*.csv". The whole search runs inside GetFiles, so the list it returns
''' can be counted and read several times without searching again.
''' </summary>
Public NotInheritable Class FastDirectoryEnumerator

    Public Shared Function GetFiles(ByVal path As String, ByVal searchPattern As String, ByVal searchOption As SearchOption) As IEnumerable(Of FileData)
        Return GetFiles(path, searchPattern, searchOption, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Same search, reporting as it goes: progress(done, total) after each folder, where done
    ''' counts the folders searched and total adds the folders still waiting (total is at least 1,
    ''' and done reaches total at the end); fileFound(path) for each matching file. Folders that
    ''' cannot be read, or do not exist, are passed over.
    ''' </summary>
    Public Shared Function GetFiles(ByVal path As String, ByVal searchPattern As String, ByVal searchOption As SearchOption,
                                    ByVal progress As Action(Of Integer, Integer), ByVal fileFound As Action(Of String)) As IEnumerable(Of FileData)
        Dim found As New List(Of FileData)
        Dim waiting As New Stack(Of String)
        waiting.Push(path)
        Dim done As Integer = 0

        While waiting.Count > 0
            Dim folder As String = waiting.Pop()
            Try
                For Each f As String In Directory.GetFiles(folder, searchPattern)
                    found.Add(New FileData(New FileInfo(f)))
                    If fileFound IsNot Nothing Then fileFound(f)
                Next
                If searchOption = SearchOption.AllDirectories Then
                    For Each d As String In Directory.GetDirectories(folder)
                        waiting.Push(d)
                    Next
                End If
            Catch ex As UnauthorizedAccessException
            Catch ex As IOException
            End Try
            done += 1
            If progress IsNot Nothing Then progress(done, done + waiting.Count)
        End While

        Return found
    End Function

    Private Sub New()
    End Sub

End Class

End Namespace
