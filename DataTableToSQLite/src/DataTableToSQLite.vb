' Copies a DataTable's rows into a table of a SQLite database file on a BackgroundWorker thread.
' Start checks the inputs and launches DoWork. DoWork creates the file if it is absent, creates
' the table or adds any DataTable columns the existing table lacks, then inserts every row inside
' one transaction through a single parameterized INSERT. DoWork's result is True or the caught
' exception. The completion handler copies that into shared fields, and callers poll IsFinished,
' which rethrows a stored exception, while CurrentProgress reports a percentage updated after each
' row.
Imports System.Data.SQLite
Imports System.ComponentModel

Public Class DataTableToSQLite

    '###################################################################################################
    'PRIVATE VARS
    '###################################################################################################

    Private _dataTable As DataTable
    Private _tableName As String
    Private _databasePath As String
    ''' <summary>
    ''' WithEvents is required for the Handles clauses below; there is one worker per instance, so
    ''' calling Start again while it is still busy makes RunWorkerAsync throw
    ''' InvalidOperationException.
    ''' </summary>
    Private WithEvents _backgroundWorker As New BackgroundWorker
    ''' <summary>
    ''' Set only by the completion handler; _result then holds True on success or the Exception
    ''' caught in DoWork.
    ''' </summary>
    Private _isFinished As Boolean
    Private _result As Object
    ''' <summary>
    ''' Written by the worker thread after each inserted row and read through CurrentProgress; it
    ''' runs from 0 to 100.
    ''' </summary>
    Private _progress As Integer = 0

    '###################################################################################################
    'PUBLIC VARS
    '###################################################################################################

    Public ReadOnly Property CurrentProgress() As Integer
        Get
            Return _progress
        End Get
    End Property

    '###################################################################################################
    'NEW
    '###################################################################################################

    ''' <summary>
    ''' Initializes a new instance of DataTableToSQLite.
    ''' </summary>
    ''' <param name="dataTable">The DataTable that will be transferred to the SQLite database.</param>
    ''' <param name="tableName">The name of the SQLite table.</param>
    ''' <param name="databasePath">The SQLite database path.</param>
    Sub New(ByVal dataTable As DataTable, ByVal tableName As String, ByVal databasePath As String)
        _dataTable = dataTable
        _tableName = tableName
        _databasePath = databasePath
    End Sub

    '###################################################################################################
    'PUBLIC SUBS/FUNCTIONS
    '###################################################################################################

    ''' <summary>
    ''' Start the transfer of the DataTable into the SQLite database.
    ''' </summary>
    Public Sub Start()

        ' In Visual Basic, comparing a Nothing string with "" is True, so a missing table name or
        ' path is rejected here just like an empty one.
        If _dataTable Is Nothing Then
            Throw New ArgumentNullException("DataTable")
        ElseIf _tableName = "" Then
            Throw New ArgumentNullException("TableName")
        ElseIf _databasePath = "" Then
            Throw New ArgumentNullException("DatabasePath")
        End If

        'Start the backgroundWorker
        _backgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on a background thread; every exception is caught and stored in e.Result instead of
    ''' escaping, so it reaches the caller only through IsFinished.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork

        Try

            'Create SQLite file if the database does not yet exist
            If IO.File.Exists(_databasePath) = False Then
                SQLiteConnection.CreateFile(_databasePath)
            End If

            'Build the SQLite connection string
            Dim sqliteConnectionBuilder As New SQLiteConnectionStringBuilder()
            sqliteConnectionBuilder.DataSource = _databasePath

            'Open a new SQLite connection using the connection string
            Using sqliteConnection As New SQLiteConnection(sqliteConnectionBuilder.ToString)
                sqliteConnection.Open()

                'Get list of existent tableNames
                Dim tableNames As List(Of String) = GetListOfTableNames(sqliteConnection)

                'Create table in SQLite if it does not yet exist
                If tableNames.Any(Function(tableName) tableName.ToLower = _tableName.ToLower) = False Then
                    CreateTable(sqliteConnection)
                Else 'Table has already been created
                    ' Existing columns are only ever added to, never dropped or retyped; SQLite
                    ' columns missing from the DataTable are simply left out of the INSERT.
                    Dim columnNamesInTable As List(Of String) = GetListOfColumnNamesInTable(_tableName, sqliteConnection) 'Get list of columnNames that are already existing in the SQLite table...

                    'Add columns to SQLite table if it has been changed in the meantime
                    For Each column As DataColumn In _dataTable.Columns
                        If columnNamesInTable.Any(Function(columnName) columnName.ToLower = column.ColumnName.ToLower) = False Then
                            AddColumn(sqliteConnection, column.ColumnName, column.DataType)
                        End If
                    Next
                End If

                'Create a SQLite transaction
                Using transaction As SQLiteTransaction = sqliteConnection.BeginTransaction

                    'Insert the datarows into the SQLite table
                    Dim columnNames As New List(Of String)
                    For Each column As DataColumn In _dataTable.Columns
                        columnNames.Add(column.ColumnName)
                    Next

                    Dim sqliteColumnNames As String = String.Join(", ", (From columnName In columnNames Select QuoteIdentifier(columnName)).ToArray())
                    Dim sqliteParameterNames As String = String.Join(", ", (From columnName In columnNames Select "@p" & columnNames.IndexOf(columnName)).ToArray())
                    ' For a table named My"T, QuoteIdentifier gives "My""T", so the statement
                    ' reads INSERT INTO "My""T"("A", "B", "C") VALUES (@p0, @p1, @p2);.
                    Dim sqliteInsertCommand As String = String.Format("INSERT INTO {0}({1}) VALUES ({2});", QuoteIdentifier(_tableName), sqliteColumnNames, sqliteParameterNames)
                    Using sqliteInsertCmd As New SQLiteCommand(sqliteInsertCommand, sqliteConnection, transaction)
                        Dim currentRowIndex As Long = 0
                        Dim totalRows As Long = _dataTable.Rows.Count

                        For Each dataRow As DataRow In _dataTable.Rows
                            ' The command is reused for every row; parameters are cleared and
                            ' added again so each row binds only its own values.
                            sqliteInsertCmd.Parameters.Clear()

                            For Each column As DataColumn In _dataTable.Columns
                                sqliteInsertCmd.Parameters.AddWithValue("@p" & column.Ordinal, dataRow(column.ColumnName))
                            Next

                            sqliteInsertCmd.ExecuteNonQuery()

                            currentRowIndex += 1
                            ' Floating division before CInt: with 3 rows, progress becomes 33, 67,
                            ' then 100. With zero rows the loop never runs, so there is no
                            ' division by zero and progress stays 0.
                            _progress = CInt((currentRowIndex / totalRows) * 100)
                        Next
                    End Using

                    'Commit data into the SQLite database
                    transaction.Commit()
                End Using

                ' Closed explicitly before the Using block disposes the connection.
                sqliteConnection.Close()
            End Using

            ' Forces a full collection and waits for finalizers, so success is reported only after
            ' that completes.
            GC.Collect()
            GC.WaitForPendingFinalizers()

            e.Result = True

        Catch ex As Exception
            ' A failure here abandons the insert transaction without Commit, and disposing it
            ' rolls the inserts back. A table or columns already committed by CreateTable or
            ' AddColumn remain.
            e.Result = ex
        End Try

    End Sub

    ''' <summary>
    ''' Commits in its own transaction before the insert transaction starts, so the table exists
    ''' before any INSERT is prepared; IF NOT EXISTS keeps a repeat call harmless.
    ''' </summary>
    Private Sub CreateTable(ByVal sqLiteConnection As SQLiteConnection)
        Using transaction As SQLiteTransaction = sqLiteConnection.BeginTransaction
            'Get list of columns and their specific SQLite dataTypes
            Dim columnList As New List(Of String)
            For Each column As DataColumn In _dataTable.Columns
                columnList.Add(QuoteIdentifier(column.ColumnName) & " " & GetSQLiteTypeFromNetType(column.DataType))
            Next
            Dim columns As String = String.Join(", ", columnList.ToArray()) 'Turn the list into a command

            Dim sqliteCreateTableCommand As String = String.Format("CREATE TABLE IF NOT EXISTS {0} ({1});", QuoteIdentifier(_tableName), columns)
            Using sqliteCreateTableCmd As New SQLiteCommand(sqliteCreateTableCommand, sqLiteConnection, transaction)
                sqliteCreateTableCmd.ExecuteNonQuery()
                transaction.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Issues one ALTER TABLE per missing column, each committed separately, using the same type
    ''' mapping as CreateTable.
    ''' </summary>
    Private Sub AddColumn(ByVal sqLiteConnection As SQLiteConnection, ByVal columnName As String, ByVal dataType As Type)
        Using transaction As SQLiteTransaction = sqLiteConnection.BeginTransaction
            Dim sqliteAlterTableCommand As String = String.Format("ALTER TABLE {0} ADD COLUMN {1} {2};", QuoteIdentifier(_tableName), QuoteIdentifier(columnName), GetSQLiteTypeFromNetType(dataType))
            Using sqliteAlterTableCmd As New SQLiteCommand(sqliteAlterTableCommand, sqLiteConnection, transaction)
                sqliteAlterTableCmd.ExecuteNonQuery()
                transaction.Commit()
            End Using
        End Using
    End Sub

    Private Shared Function GetListOfColumnNamesInTable(ByVal tableName As String, ByVal sqliteConnection As SQLiteConnection) As List(Of String)
        Dim columnInfoTable As DataTable = ExecuteQuery(sqliteConnection, "PRAGMA table_info(" & QuoteIdentifier(tableName) & ");")
        Return (From dataRow As DataRow In columnInfoTable.Rows.OfType(Of DataRow)()
               Select name = dataRow("name").ToString()).ToList
    End Function

    Private Shared Function GetListOfTableNames(ByVal sqliteConnection As SQLiteConnection) As List(Of String)
        ' sqlite_master lists schema objects; filtering on type='table' leaves only tables, whose
        ' names are read from the "name" field.
        Dim tableNamesTable As DataTable = ExecuteQuery(sqliteConnection, "SELECT * FROM sqlite_master WHERE type='table';")
        Return (From dataRow As DataRow In tableNamesTable.Rows.OfType(Of DataRow)()
               Select name = dataRow("name").ToString()).ToList
    End Function

    ''' <summary>
    ''' Runs the query without a transaction and materializes the whole result into a new DataTable
    ''' before the command and adapter are disposed.
    ''' </summary>
    Private Shared Function ExecuteQuery(ByVal sqliteConnection As SQLiteConnection, ByVal queryString As String) As DataTable
        Using sqliteCmd As New SQLiteCommand(queryString, sqliteConnection)
            Using sqliteAdapater As New SQLiteDataAdapter(sqliteCmd)
                Dim dataTable As New DataTable
                sqliteAdapater.Fill(dataTable)
                Return dataTable
            End Using
        End Using
    End Function

    Private Shared Function QuoteIdentifier(ByVal name As String) As String
        ' Wraps the name in double quotes and doubles any embedded quote, so names with spaces,
        ' keywords or quotes are valid SQLite identifiers.
        Return """" & name.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Fires after DoWork returns; e.Result carries whatever DoWork stored, True or an Exception.
    ''' </summary>
    Private Sub BackgroundWorker_WorkCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        _isFinished = True
        _result = e.Result
    End Sub

    ''' <summary>
    ''' Returns False while running. Afterwards it either returns True or throws the stored
    ''' exception, and it throws again on every later call after a failure.
    ''' </summary>
    Public Function IsFinished() As Boolean
        If _isFinished = True Then
            If TypeOf _result Is Exception Then : Throw CType(_result, Exception) : End If
            Return True
        Else
            Return False
        End If
    End Function

    '###################################################################################################
    'CONVERTERS
    'Help from: http://www.connectionstrings.com/sqlite/
    '###################################################################################################

    Private Function GetSQLiteTypeFromNetType(ByVal type As Type) As String
        ' SQLite derives column affinity from the declared name. "UNSIGNED BIG INT" contains INT,
        ' so it gets integer affinity, and DOUBLE gets real affinity. Any type not listed here,
        ' such as Guid, falls back to TEXT.
        If type Is GetType(Boolean) Then : Return "BIT"
        ElseIf type Is GetType(Char) Then : Return "CHAR(1)"
        ElseIf (type Is GetType(SByte) Or type Is GetType(Byte) Or type Is GetType(Int16)) Then : Return "SMALLINT"
        ElseIf (type Is GetType(UInt16) Or type Is GetType(Int32)) Then : Return "INTEGER"
        ElseIf (type Is GetType(UInt32) Or type Is GetType(Int64)) Then : Return "BIGINT"
        ElseIf type Is GetType(UInt64) Then : Return "UNSIGNED BIG INT"
        ElseIf type Is GetType(Single) Then : Return "REAL"
        ElseIf type Is GetType(Double) Then : Return "DOUBLE"
        ElseIf type Is GetType(String) Then : Return "TEXT"
        ElseIf type Is GetType(Date) Then : Return "TIMESTAMP"
        ElseIf type Is GetType(Decimal) Then : Return "NUMERIC"
        ElseIf type Is GetType(Byte()) Then : Return "BLOB"
        Else : Return "TEXT"
        End If
    End Function

End Class
