Imports System.Data.SQLite
Imports System.IO
Imports Xunit

Public Class DataTableToSQLiteTests

    <Fact>
    Public Sub CopiesTypedRowsIntoNewDatabaseFileAndTable()
        Dim path As String = IO.Path.Combine(NewFolder(), "surveillance.db")
        Dim table As New DataTable
        table.Columns.Add("Id", GetType(Integer))
        table.Columns.Add("Nom", GetType(String))
        table.Columns.Add("Surface", GetType(Double))
        table.Columns.Add("Date", GetType(Date))
        table.Rows.Add(1, "Parcelle A", 12.5, New Date(2026, 3, 1))
        table.Rows.Add(2, "Parcelle B", 7.25, New Date(2026, 3, 2))

        Dim copy As New DataTableToSQLite.DataTableToSQLite(table, "SURVEILLANCE", path)
        copy.Start()

        Assert.True(WaitFor(Function() copy.IsFinished(), 30))
        Assert.Equal(100, copy.CurrentProgress)
        Assert.True(File.Exists(path))
        Using connection As New SQLiteConnection("Data Source=" & path)
            connection.Open()
            Using reader = New SQLiteCommand("SELECT Id, Nom, Surface FROM SURVEILLANCE ORDER BY Id", connection).ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(1L, reader.GetInt64(0))
                Assert.Equal("Parcelle A", reader.GetString(1))
                Assert.Equal(12.5, reader.GetDouble(2))
                Assert.True(reader.Read())
                Assert.Equal("Parcelle B", reader.GetString(1))
                Assert.False(reader.Read())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub StartRefusesMissingTableName()
        Dim copy As New DataTableToSQLite.DataTableToSQLite(New DataTable, "", IO.Path.Combine(NewFolder(), "x.db"))
        Assert.Throws(Of ArgumentNullException)(Sub() copy.Start())
    End Sub

    <Fact>
    Public Sub CopiesAColumnWhoseNameHoldsASpace()
        Dim path As String = IO.Path.Combine(NewFolder(), "arbres.db")
        Dim table As New DataTable
        table.Columns.Add("Nom arbre", GetType(String))
        table.Columns.Add("Hauteur", GetType(Double))
        table.Rows.Add("Sapin", 21.5)

        Dim copy As New DataTableToSQLite.DataTableToSQLite(table, "ARBRES", path)
        copy.Start()

        Assert.True(WaitFor(Function() copy.IsFinished(), 30))
        Using connection As New SQLiteConnection("Data Source=" & path)
            connection.Open()
            Using reader = New SQLiteCommand("SELECT ""Nom arbre"", Hauteur FROM ARBRES", connection).ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal("Sapin", reader.GetString(0))
                Assert.Equal(21.5, reader.GetDouble(1))
                Assert.False(reader.Read())
            End Using
        End Using
    End Sub
End Class
