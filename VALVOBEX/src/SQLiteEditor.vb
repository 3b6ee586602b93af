' Wraps SQLite access behind shared methods that each open a short-lived connection from a
' database path, an optional license and key and a read-only flag, run one statement or query, and
' then dispose the connection. Each public path-based method delegates to a private overload that
' takes an already open connection, so a composite operation such as the table update reuses one
' connection for every step. Background variants start a new thread and return a result object at
' once; the caller polls IsFinished, which rethrows any exception recorded on the worker thread.
' The table update creates or widens the target table, then clears it or skips rows whose chosen
' values already exist, inserts the rest in one transaction and publishes percentage progress.
Imports System.Data.SQLite
Imports System.IO
Imports System.Threading

Public Class SQLiteEditor
    ''' <summary>
    ''' Handle shared between a background command thread and the caller, who polls IsFinished until
    ''' it turns True or throws.
    ''' </summary>
    Public Class CommandResult
        Private _exception As Exception
        Private _isFinished As Boolean
        Public Property IsFinished As Boolean
            Get
                ' Once the worker has recorded an exception, every later read throws it instead of
                ' returning False, so a poller learns of the failure on its next read rather than
                ' waiting forever.
                If Me._exception IsNot Nothing Then Throw Me._exception
                Return Me._isFinished
            End Get
            Friend Set(ByVal value As Boolean)
                Me._isFinished = value
            End Set
        End Property

        ''' <summary>
        ''' Called only from the worker's Catch block; _isFinished stays False, so the getter's
        ''' throw is the only signal of failure.
        ''' </summary>
        Friend Sub RaiseException(ex As Exception)
            Me._exception = ex
        End Sub
    End Class

    ''' <summary>
    ''' Same polling pattern as CommandResult, plus the table the query produced.
    ''' </summary>
    Public Class QueryResult
        Private _exception As Exception
        Private _isFinished As Boolean
        Private _dataTable As DataTable

        Public Property IsFinished As Boolean
            Get
                If Me._exception IsNot Nothing Then Throw Me._exception
                Return Me._isFinished
            End Get
            Friend Set(ByVal value As Boolean)
                Me._isFinished = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing until the worker has filled it; ExecuteQueryBackground assigns it before
        ''' setting IsFinished, so read it after IsFinished returns True.
        ''' </summary>
        Public Property DataTable As DataTable
            Get
                Return Me._dataTable
            End Get
            Friend Set(ByVal value As DataTable)
                Me._dataTable = value
            End Set
        End Property

        Friend Sub RaiseException(ex As Exception)
            Me._exception = ex
        End Sub
    End Class

    ''' <summary>
    ''' Handle for the background table update: completion or failure, percentage progress, and the
    ''' rows that were left out.
    ''' </summary>
    Public Class OperationResult
        Private _exception As Exception
        Private _isFinished As Boolean
        Private _currentProgress As Integer
        Private _skippedValues As List(Of List(Of Object))

        Public Property IsFinished As Boolean
            Get
                If Me._exception IsNot Nothing Then Throw Me._exception
                Return Me._isFinished
            End Get
            Friend Set(ByVal value As Boolean)
                Me._isFinished = value
            End Set
        End Property

        ''' <summary>
        ''' Holds a value from 0 to 100 that the worker overwrites after each inserted row, so a UI
        ''' thread can read it while the update runs.
        ''' </summary>
        Public Property CurrentProgress As Integer
            Get
                Return Me._currentProgress
            End Get
            Friend Set(ByVal value As Integer)
                Me._currentProgress = value
            End Set
        End Property

        ''' <summary>
        ''' One inner list per skipped input row, holding that row's values for the uniqueness
        ''' columns; it is assigned only when the update succeeds.
        ''' </summary>
        Public Property SkippedValues As List(Of List(Of Object))
            Get
                Return Me._skippedValues
            End Get
            Friend Set(value As List(Of List(Of Object)))
                Me._skippedValues = value
            End Set
        End Property

        Friend Sub RaiseException(ex As Exception)
            Me._exception = ex
        End Sub
    End Class

    Private Shared Function GetSQLiteConnection(databasePath As String, Optional license As String = "", Optional key As String = "", Optional [readOnly] As Boolean = False) As SQLiteConnection
        Dim connectionStringBuilder As New SQLiteConnectionStringBuilder() With {
            .DataSource = databasePath,
            .ReadOnly = [readOnly]
        }

        Dim sqliteConnection As New SQLiteConnection(connectionStringBuilder.ToString())

        sqliteConnection.Open()
        If Not String.IsNullOrEmpty(license) AndAlso Not String.IsNullOrEmpty(key) Then
            UseEncryption(sqliteConnection, license, key)
        End If
        Return sqliteConnection
    End Function

    Private Shared Sub UseEncryption(ByVal sqliteConnection As SQLiteConnection, license As String, key As String)
        Dim pragmaCommand As String = String.Format("PRAGMA key='{0}';PRAGMA lic='{1}';", Replace(key, "'", "''"), Replace(license, "'", "''"))
        ExecuteCommand(sqliteConnection, pragmaCommand)
    End Sub

    Public Shared Sub UnlockDatabase(databasePath As String, license As String, key As String)
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            Dim pragmaCommand As String = "PRAGMA rekey=''"
            ExecuteCommand(sqliteConnection, pragmaCommand)
        End Using
    End Sub

    ''' <summary>
    ''' The query runs on a read-only connection unless readOnly is False. The returned DataTable is
    ''' disconnected, so it stays usable after the Using block has closed the connection.
    ''' </summary>
    Public Shared Function ExecuteQuery(databasePath As String, query As String, Optional license As String = "", Optional key As String = "", Optional [readOnly] As Boolean = True) As DataTable
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, [readOnly])
            Return ExecuteQuery(sqliteConnection, query)
        End Using
    End Function

    ''' <summary>
    ''' Expects an open connection; the adapter reads every row of the result into a new table.
    ''' </summary>
    Private Shared Function ExecuteQuery(sqliteConnection As SQLiteConnection, query As String) As DataTable
        Using sqliteDataAdapter As New SQLiteDataAdapter(query, sqliteConnection)
            Dim dataTable As New DataTable
            sqliteDataAdapter.Fill(dataTable)
            Return dataTable
        End Using
    End Function

    ''' <summary>
    ''' The thread is not marked as a background thread, so a running query keeps the process alive
    ''' until it completes.
    ''' </summary>
    Public Shared Function ExecuteQueryBackground(databasePath As String, query As String, Optional license As String = "", Optional key As String = "", Optional [readOnly] As Boolean = True) As QueryResult
        Dim queryResult As New QueryResult
        Dim executeQueryThread As New Thread(
            Sub()
                Try
                    ' Goes through the public overload, so the worker thread opens and disposes
                    ' its own connection.
                    queryResult.DataTable = SQLiteEditor.ExecuteQuery(databasePath, query, license, key, [readOnly])
                    queryResult.IsFinished = True
                Catch ex As Exception
                    queryResult.RaiseException(ex)
                End Try
            End Sub)
        executeQueryThread.Start()
        Return queryResult
    End Function

    ''' <summary>
    ''' There is no read-only option here; the command always runs on a writable connection.
    ''' </summary>
    Public Shared Function ExecuteCommandBackground(databasePath As String, command As String, Optional license As String = "", Optional key As String = "") As CommandResult
        Dim commandResult As New CommandResult
        Dim executeCommandThread As New Thread(
            Sub()
                Try
                    SQLiteEditor.ExecuteCommand(databasePath, command, license, key)
                    commandResult.IsFinished = True
                Catch ex As Exception
                    commandResult.RaiseException(ex)
                End Try
            End Sub)
        executeCommandThread.Start()
        Return commandResult
    End Function

    ''' <summary>
    ''' Opens a writable connection, applies the key and license if both are present, runs the
    ''' statement, and closes the connection.
    ''' </summary>
    Public Shared Sub ExecuteCommand(databasePath As String, command As String, Optional license As String = "", Optional key As String = "")
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            ExecuteCommand(sqliteConnection, command)
        End Using
    End Sub

    ''' <summary>
    ''' The count of affected rows that ExecuteNonQuery returns is discarded.
    ''' </summary>
    Private Shared Sub ExecuteCommand(sqliteConnection As SQLiteConnection, command As String)
        Using sqliteCommand As New SQLiteCommand(command, sqliteConnection)
            sqliteCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Overload that can clear existing rows but performs no duplicate check, because it passes
    ''' Nothing for the uniqueness columns.
    ''' </summary>
    Public Shared Function UpdateDatabaseTableWithDataTable(databasePath As String, dataTable As DataTable, tableName As String, Optional deleteExistingRows As Boolean = False, Optional license As String = "", Optional key As String = "") As OperationResult
        Dim operationResult As New OperationResult
        Dim updateDatabaseWithDataTableThread As New Thread(
            Sub()
                UpdateDatabaseTableWithDataTableInner(databasePath, dataTable, tableName, deleteExistingRows, Nothing, license, key, operationResult)
            End Sub)
        updateDatabaseWithDataTableThread.Start()
        Return operationResult
    End Function

    ''' <summary>
    ''' Overload that skips rows already present by the given columns; it never deletes existing
    ''' rows.
    ''' </summary>
    Public Shared Function UpdateDatabaseTableWithDataTable(databasePath As String, dataTable As DataTable, tableName As String, columnsToCheckForUniqueValues As List(Of String), Optional license As String = "", Optional key As String = "") As OperationResult
        Dim operationResult As New OperationResult
        Dim updateDatabaseWithDataTableThread As New Thread(
            Sub()
                UpdateDatabaseTableWithDataTableInner(databasePath, dataTable, tableName, False, columnsToCheckForUniqueValues, license, key, operationResult)
            End Sub)
        updateDatabaseWithDataTableThread.Start()
        Return operationResult
    End Function

    ''' <summary>
    ''' Runs on the worker thread. Every failure, including a failure to open the connection or to
    ''' change the schema, is caught and stored in operationResult rather than thrown to the caller.
    ''' </summary>
    Private Shared Sub UpdateDatabaseTableWithDataTableInner(databasePath As String, dataTable As DataTable, tableName As String, deleteExistingRows As Boolean, columnsToCheckForUniqueValues As List(Of String), license As String, key As String, operationResult As OperationResult)
        Try
            ' A missing database file is created empty first, so a fresh path can receive a new
            ' table.
            If Not File.Exists(databasePath) Then
                SQLiteConnection.CreateFile(databasePath)
            End If

            Dim skippedValues As New List(Of List(Of Object))
            Using sqliteConnection = GetSQLiteConnection(databasePath, license, key, False)
                'if table doesn't exist create it otherwise add columns
                Dim tableNames As List(Of String) = GetListOfTableNames(sqliteConnection)
                ' Table names are compared case-insensitively, so an existing table "Orders"
                ' matches tableName "orders" and no new table is created.
                If Not tableNames.Any(Function(t) t.ToLower = tableName.ToLower) Then
                    CreateTable(sqliteConnection, dataTable, tableName)
                Else
                    'if table has columns that were added in the new app version add them
                    Dim columnNames As List(Of String) = GetListOfColumnNamesInTable(sqliteConnection, tableName)
                    ' Columns are only ever added, never dropped or retyped. Database columns that
                    ' dataTable lacks are left alone and get NULL for the inserted rows.
                    For Each column As DataColumn In dataTable.Columns
                        If Not columnNames.Any(Function(columnName) columnName.ToLower = column.ColumnName.ToLower) Then
                            AddColumn(sqliteConnection, tableName, column.ColumnName, column.DataType)
                        End If
                    Next

                    'if table already exists and deleteExistingRows is true, delete contents
                    If deleteExistingRows Then
                        ' This runs only when the table already existed; a newly created table is
                        ' empty anyway.
                        Using deleteDataCommand = New SQLiteCommand("DELETE FROM " & tableName, sqliteConnection)
                            deleteDataCommand.ExecuteNonQuery()
                        End Using
                    End If
                End If

                'cache values of rows passed into the function so we can check if they are already in db 
                Dim checkForUniqueRows = columnsToCheckForUniqueValues IsNot Nothing AndAlso columnsToCheckForUniqueValues.Any
                ' Existing rows are bucketed by the hash code of their values joined with "|".
                ' Different values can share a hash, so each bucket keeps the full value
                ' lists, and CheckIfValuesAlreadyInTable compares their text.
                Dim rowValues As New Dictionary(Of Integer, List(Of List(Of Object)))
                ' Only the uniqueness columns of the rows already in the table are read, which
                ' keeps the cache small.
                If checkForUniqueRows Then
                    Dim dbDataTable As DataTable = ExecuteQuery(sqliteConnection, String.Format("SELECT {0} FROM {1}", String.Join(", ", columnsToCheckForUniqueValues.ToArray), tableName))
                    For Each row As DataRow In dbDataTable.Select
                        Dim values As IEnumerable(Of Object) = columnsToCheckForUniqueValues.Select(Function(columnName) row.Item(columnName))
                        'get key for values
                        Dim valuesKey = (String.Join("|", values.Select(Function(v) v.ToString).ToArray)).GetHashCode
                        If Not rowValues.ContainsKey(valuesKey) Then
                            rowValues.Add(valuesKey, New List(Of List(Of Object)))
                        End If
                        rowValues(valuesKey).Add(values.ToList)
                    Next
                End If

                ' The DDL and DELETE above run before this transaction begins and are not part of
                ' it. If an insert throws, the transaction is disposed without Commit and none of
                ' the inserted rows are kept.
                Using sqliteTransaction As SQLiteTransaction = sqliteConnection.BeginTransaction()
                    'setup insert command
                    Dim columnNames As New List(Of String)
                    For Each column As DataColumn In dataTable.Columns
                        columnNames.Add(column.ColumnName)
                    Next
                    Dim columnNamesString As String = String.Join(", ", columnNames.ToArray)
                    ' Parameter names are "@" plus the column name, matching the names given to
                    ' AddWithValue below.
                    Dim columnParameters As String = String.Join(", ", columnNames.Select(Function(columnName) "@" & columnName).ToArray)
                    Dim insertSQL = String.Format("INSERT INTO {0}({1}) VALUES ({2});", tableName, columnNamesString, columnParameters)
                    Using insertCommand = New SQLiteCommand(insertSQL, sqliteConnection, sqliteTransaction)
                        Dim insertCounter As Long = 0
                        ' This count includes rows that will be skipped, so it is the denominator
                        ' for progress.
                        Dim numberOfRows As Long = dataTable.Rows.Count
                        'iterate rows and insert into table
                        For Each row As DataRow In dataTable.Rows
                            'if checking rows for unique values and the row is already there skip
                            If checkForUniqueRows Then
                                ' rowValues is built only from rows that existed before the call
                                ' and is not updated as rows are inserted, so two identical rows
                                ' in dataTable are both inserted.
                                Dim values As IEnumerable(Of Object) = columnsToCheckForUniqueValues.Select(Function(columnName) row.Item(columnName))
                                If CheckIfValuesAlreadyInTable(rowValues, values) Then
                                    'add skipped value to list so that it can be exposed in operation result object
                                    skippedValues.Add(values.ToList)
                                    ' A skipped row does not advance insertCounter, so with 10
                                    ' rows of which 2 are skipped the final progress is 80, not
                                    ' 100.
                                    Continue For
                                End If
                            End If

                            'insert new row
                            insertCommand.Parameters.Clear()
                            For Each column As DataColumn In dataTable.Columns
                                insertCommand.Parameters.AddWithValue("@" & column.ColumnName, row.Item(column.ColumnName))
                            Next
                            insertCommand.ExecuteNonQuery()

                            'calculate %progress so that UI thread can get latest progress 
                            insertCounter += 1
                            ' CInt rounds to the nearest integer: after 1 of 3 rows the value is
                            ' 33, after 2 of 3 it is 67. An empty dataTable never enters the loop,
                            ' so there is no division by zero.
                            operationResult.CurrentProgress = CInt(insertCounter / numberOfRows * 100)
                        Next
                    End Using
                    sqliteTransaction.Commit()
                End Using
            End Using
            ' Success is reported only after the commit and after the connection has been
            ' disposed.
            operationResult.IsFinished = True
            operationResult.SkippedValues = skippedValues
        Catch ex As Exception
            ' After this, reading IsFinished throws ex; CurrentProgress keeps the last value that
            ' was reached.
            operationResult.RaiseException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the hash bucket holds a list whose elements' text equals the
    ''' given values' text one by one and in order. A matching hash alone is not enough.
    ''' </summary>
    Private Shared Function CheckIfValuesAlreadyInTable(uniqueValues As Dictionary(Of Integer, List(Of List(Of Object))), values As IEnumerable(Of Object)) As Boolean
        ' Built the same way as the keys in UpdateDatabaseTableWithDataTableInner, so equal text
        ' always lands in the same bucket.
        Dim valuesKey = (String.Join("|", values.Select(Function(v) v.ToString).ToArray)).GetHashCode
        If uniqueValues.ContainsKey(valuesKey) Then
            For Each list In uniqueValues(valuesKey)
                ' Because the comparison uses ToString, a stored integer 5 matches an incoming
                ' string "5".
                If list.Select(Function(v) v.ToString).SequenceEqual(values.Select(Function(v) v.ToString)) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Column order and names follow dataTable, and each declared type comes from
    ''' GetSQLiteTypeFromNetType.
    ''' </summary>
    Private Shared Sub CreateTable(sqliteConnection As SQLiteConnection, dataTable As DataTable, tableName As String)
        Dim columns As New List(Of String)
        For Each column As DataColumn In dataTable.Columns
            columns.Add(column.ColumnName & " " & GetSQLiteTypeFromNetType(column.DataType))
        Next
        Dim columnsAsString = String.Join(", ", columns.ToArray)
        Dim createTableSQL As String = String.Format("CREATE TABLE IF NOT EXISTS {0} ({1});", tableName, columnsAsString)
        ExecuteCommand(sqliteConnection, createTableSQL)
    End Sub

    ''' <summary>
    ''' Takes the column's SQL type as raw text, unlike the private overload that maps a .NET type.
    ''' </summary>
    Public Shared Sub AddColumn(databasePath As String, tableName As String, columnName As String, columnType As String, Optional license As String = "", Optional key As String = "")
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            AddColumn(sqliteConnection, tableName, columnName, columnType)
        End Using
    End Sub

    ''' <summary>
    ''' Maps the .NET type to a declared SQLite type, then delegates to the string-typed overload.
    ''' </summary>
    Private Shared Sub AddColumn(sqliteConnection As SQLiteConnection, tableName As String, columnName As String, dataType As Type)
        AddColumn(sqliteConnection, tableName, columnName, GetSQLiteTypeFromNetType(dataType))
    End Sub

    Private Shared Sub AddColumn(sqliteConnection As SQLiteConnection, tableName As String, columnName As String, columnType As String)
        ' In SQLite, rows that already exist get NULL in a column added without a default.
        Dim alterTableSQL = String.Format("ALTER TABLE {0} ADD COLUMN {1} {2};", tableName, columnName, columnType)
        ExecuteCommand(sqliteConnection, alterTableSQL)
    End Sub

    Public Shared Function GetListOfColumnNamesInTable(databasePath As String, tableName As String, Optional license As String = "", Optional key As String = "") As List(Of String)
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            Return GetListOfColumnNamesInTable(sqliteConnection, tableName)
        End Using
    End Function

    Private Shared Function GetListOfColumnNamesInTable(sqliteConnection As SQLiteConnection, tableName As String) As List(Of String)
        ' table_info returns one row per column, with its name in the "name" field. The table name
        ' is wrapped in double quotes with embedded quotes doubled. An unknown table yields no
        ' rows, so the result is an empty list.
        Dim columnNamesSchema As DataTable = ExecuteQuery(sqliteConnection, "PRAGMA table_info(""" & Replace(tableName, """", """""") & """);")
        Return (From dataRow As DataRow In columnNamesSchema.Rows.OfType(Of DataRow)()
                Select name = dataRow.Item("name").ToString()).ToList()
    End Function

    ''' <summary>
    ''' The column name is compared case-insensitively, in the same way as the table names in the
    ''' update.
    ''' </summary>
    Public Shared Function ColumnExistsInTable(databasePath As String, tableName As String, columnName As String, Optional license As String = "", Optional key As String = "") As Boolean
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            Return GetListOfColumnNamesInTable(sqliteConnection, tableName).Any(Function(c) c.ToLower = columnName.ToLower)
        End Using
    End Function

    Public Shared Function GetListOfTableNames(databasePath As String, Optional license As String = "", Optional key As String = "") As List(Of String)
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            Return GetListOfTableNames(sqliteConnection)
        End Using
    End Function

    Private Shared Function GetListOfTableNames(sqliteConnection As SQLiteConnection) As List(Of String)
        ' The list holds every row of sqlite_master whose type is 'table', which can include
        ' SQLite's own tables such as sqlite_sequence.
        Dim tablesNameSchema As DataTable = ExecuteQuery(sqliteConnection, "SELECT * FROM sqlite_master WHERE type='table';")
        Return (From dataRow As DataRow In tablesNameSchema.Rows.OfType(Of DataRow)()
                Select name = dataRow.Item("name").ToString()).ToList()
    End Function

    ''' <summary>
    ''' The comparison is case-insensitive, so "ORDERS" finds a table named "orders".
    ''' </summary>
    Public Shared Function TableExists(databasePath As String, tableName As String, Optional license As String = "", Optional key As String = "") As Boolean
        Using sqliteConnection As SQLiteConnection = GetSQLiteConnection(databasePath, license, key, False)
            Return GetListOfTableNames(sqliteConnection).Any(Function(t) t.ToLower = tableName.ToLower)
        End Using
    End Function

    ''' <summary>
    ''' Runs VACUUM through the public ExecuteCommand, so it gets a writable connection that uses
    ''' the key when one is supplied.
    ''' </summary>
    Public Shared Sub Vacuum(databasePath As String, Optional license As String = "", Optional key As String = "")
        SQLiteEditor.ExecuteCommand(databasePath, "VACUUM", license, key)
    End Sub

    ''' <summary>
    ''' Returns a declared column type name, from which SQLite derives column affinity: "UNSIGNED
    ''' BIG INT" contains INT and gets integer affinity, DOUBLE gets real affinity, and TIMESTAMP
    ''' gets numeric affinity. Any type not listed, such as Guid, falls back to TEXT.
    ''' </summary>
    Private Shared Function GetSQLiteTypeFromNetType(ByVal type As Type) As String
        If type Is GetType(Boolean) Then
            Return "BIT"
        ElseIf type Is GetType(Char) Then
            Return "CHAR(1)"
        ElseIf type Is GetType(SByte) Or type Is GetType(Byte) Or type Is GetType(Short) Then
            Return "SMALLINT"
        ElseIf type Is GetType(UShort) Or type Is GetType(Integer) Then
            Return "INTEGER"
        ElseIf type Is GetType(UInteger) Or type Is GetType(Long) Then
            Return "BIGINT"
        ElseIf type Is GetType(ULong) Then
            Return "UNSIGNED BIG INT"
        ElseIf type Is GetType(Single) Then
            Return "REAL"
        ElseIf type Is GetType(Double) Then
            Return "DOUBLE"
        ElseIf type Is GetType(String) Then
            Return "TEXT"
        ElseIf type Is GetType(Date) Then
            Return "TIMESTAMP"
        ElseIf type Is GetType(Decimal) Then
            Return "NUMERIC"
        ElseIf type Is GetType(Byte()) Then
            Return "BLOB"
        Else
            Return "TEXT"
        End If
    End Function
End Class
