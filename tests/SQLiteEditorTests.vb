Imports System.IO
Imports VALVOBEX
Imports Xunit

''' <summary>
''' SQLiteEditor as the program calls it: with a license and a key, which it sends as PRAGMA
''' key / PRAGMA lic. Plain SQLite has neither pragma and ignores both, so the file stays
''' readable without them.
''' </summary>
Public Class SQLiteEditorTests
    Private Const License As String = "ExtData"
    Private Const Key As String = "test-key"

    <Fact>
    Public Sub CommandsAndQueriesRunOnARealFile()
        Dim path As String = IO.Path.Combine(NewFolder(), "config.db")
        SQLiteEditor.ExecuteCommand(path, "CREATE TABLE Chantier (Nom TEXT, Surface DOUBLE)", License, Key)
        SQLiteEditor.ExecuteCommand(path, "INSERT INTO Chantier VALUES ('Nord', 3.5)", License, Key)
        Dim command As SQLiteEditor.CommandResult = SQLiteEditor.ExecuteCommandBackground(path, "INSERT INTO Chantier VALUES ('Sud', 1.5)", License, Key)
        Assert.True(WaitFor(Function() command.IsFinished, 30))

        Assert.True(SQLiteEditor.TableExists(path, "chantier", License, Key))
        Assert.False(SQLiteEditor.TableExists(path, "Entity", License, Key))
        Assert.True(SQLiteEditor.ColumnExistsInTable(path, "Chantier", "SURFACE", License, Key))
        Assert.False(SQLiteEditor.ColumnExistsInTable(path, "Chantier", "Date", License, Key))

        Dim table As DataTable = SQLiteEditor.ExecuteQuery(path, "SELECT Nom FROM Chantier ORDER BY Nom", License, Key)
        Assert.Equal({"Nord", "Sud"}, table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())

        Dim background As SQLiteEditor.QueryResult = SQLiteEditor.ExecuteQueryBackground(path, "SELECT SUM(Surface) FROM Chantier", License, Key)
        Assert.True(WaitFor(Function() background.IsFinished, 30))
        Assert.Equal(5.0, CDbl(background.DataTable.Rows(0)(0)))

        ' Read without license and key: plain SQLite did not encrypt the file.
        Assert.Equal(2, SQLiteEditor.ExecuteQuery(path, "SELECT * FROM Chantier").Rows.Count)
    End Sub

    <Fact>
    Public Sub UpdateTableWithDataTableCreatesAddsColumnsAndReplacesRows()
        Dim path As String = IO.Path.Combine(NewFolder(), "new.db")
        Dim first As New DataTable
        first.Columns.Add("Code", GetType(String))
        first.Rows.Add("A")
        first.Rows.Add("B")
        Dim result As SQLiteEditor.OperationResult = SQLiteEditor.UpdateDatabaseTableWithDataTable(path, first, "CodeUtil", False, License, Key)
        Assert.True(WaitFor(Function() result.IsFinished, 30))
        Assert.True(File.Exists(path))
        Assert.Equal(100, result.CurrentProgress)

        Dim second As New DataTable
        second.Columns.Add("Code", GetType(String))
        second.Columns.Add("Nombre", GetType(Integer))
        second.Rows.Add("C", 7)
        result = SQLiteEditor.UpdateDatabaseTableWithDataTable(path, second, "CodeUtil", True, License, Key)
        Assert.True(WaitFor(Function() result.IsFinished, 30))

        Dim rows As DataTable = SQLiteEditor.ExecuteQuery(path, "SELECT Code, Nombre FROM CodeUtil", License, Key)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("C", CStr(rows.Rows(0)("Code")))
        Assert.Equal(7L, CLng(rows.Rows(0)("Nombre")))
    End Sub

    <Fact>
    Public Sub UniqueCheckSkipsRowsWithIntegerKeysAlreadyThere()
        Dim path As String = IO.Path.Combine(NewFolder(), "unique.db")
        Dim rows As New DataTable
        rows.Columns.Add("id", GetType(Integer))
        rows.Rows.Add(1)
        rows.Rows.Add(2)
        For Each import As Integer In {1, 2}
            Dim result As SQLiteEditor.OperationResult = SQLiteEditor.UpdateDatabaseTableWithDataTable(path, rows, "Points", New List(Of String) From {"id"})
            Assert.True(WaitFor(Function() result.IsFinished, 30))
        Next
        Assert.Equal(2, SQLiteEditor.ExecuteQuery(path, "SELECT id FROM Points").Rows.Count)
    End Sub

    <Fact>
    Public Sub BackgroundFailureIsRethrownByIsFinished()
        Dim path As String = IO.Path.Combine(NewFolder(), "bad.db")
        Dim result As SQLiteEditor.CommandResult = SQLiteEditor.ExecuteCommandBackground(path, "INSERT INTO Missing VALUES (1)")
        Dim deadline As Date = Now.AddSeconds(30)
        Dim thrown As Exception = Nothing
        Do While thrown Is Nothing AndAlso Now < deadline
            Try
                If result.IsFinished Then Exit Do
            Catch ex As Exception
                thrown = ex
            End Try
            Threading.Thread.Sleep(10)
        Loop
        Assert.NotNull(thrown)
        Assert.Contains("Missing", thrown.Message)
    End Sub
End Class
