' Stores baskets of entries in a local SQLite database and keeps a cached count of today's baskets
' for the current operator. AddPanier reads one GPS time and position from an open Frm_NORMENIA,
' takes the next basket id, inserts one row per entry, then refreshes the count. Each read or
' write opens its own connection through GetDatabaseConnection, which first creates the file and
' runs a schema command if the file is missing. The cached count is refreshed on first read, when
' one particular setting changes, after each add, and by a one-minute timer once the calendar day
' has changed. Every refresh raises CurrentPanierCountChanged.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.Mobile
Imports Support

Namespace NORMENIA
Public Class Panier

    ''' <summary>
    ''' Declared WithEvents so its Tick is routed to EnsureCurrentCountUpdated through the Handles
    ''' clause.
    ''' </summary>
    Private Shared WithEvents _timer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Day the cached count was computed for. It starts as Date.MinValue, so the first tick always
    ''' differs from today and triggers a refresh.
    ''' </summary>
    Private Shared CurrentPanierDay As Date
    ''' <summary>
    ''' Stays Nothing until the first refresh, which lets CurrentPanierCount tell "not loaded yet"
    ''' apart from a real count of zero.
    ''' </summary>
    Private Shared camCurrentPanierCount As Integer?
    ''' <summary>
    ''' Runs once, before the first use of any shared member. A Windows Forms timer ticks on the
    ''' message loop of the thread that created it, so this needs a UI thread with a running loop.
    ''' </summary>
    Shared Sub New()
        _timer = New System.Windows.Forms.Timer
        AddHandler My.MySettings.Default.PropertyChanged, Sub(s, e)
                                                              If e.PropertyName = ResourceStrings.GetString(6345) Then
                                                                  UpdateCurrentPaniereCount()
                                                              End If
                                                          End Sub
        ' Sixty seconds, so a change of day is noticed at most about one minute late.
        _timer.Interval = 60000
        _timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Refreshes only when the date has changed. For example, a tick at 00:00:30 on a new day sees
    ''' CurrentPanierDay still set to yesterday and recounts.
    ''' </summary>
    Private Shared Sub EnsureCurrentCountUpdated() Handles _timer.Tick
        If CurrentPanierDay <> Date.Now.Date Then
            ' A failure goes to the program's thread-exception handling, as a timer's does on Windows.
            Try
                UpdateCurrentPaniereCount()
            Catch ex As Exception
                Application.OnThreadException(ex)
            End Try
        End If
    End Sub

    Public Shared ReadOnly Property CurrentPanierCount As Integer
        Get
            ' Lazy load on first access. Later reads return the cached value without touching the
            ' database.
            If camCurrentPanierCount Is Nothing Then
                UpdateCurrentPaniereCount()
            End If
            ' The nullable value is set by the update above, so the narrowing to Integer has a
            ' value here unless the update threw.
            Return camCurrentPanierCount
        End Get
    End Property

    ''' <summary>
    ''' Raised with Nothing as sender because the class has no instance to pass.
    ''' </summary>
    Public Shared Event CurrentPanierCountChanged As EventHandler
    Private Shared Sub UpdateCurrentPaniereCount()
        Dim currentDay = Date.Now.Date
        ' Covers the whole local day, from today 00:00:00 to 23:59:59, one second before midnight.
        Dim tomorrow = currentDay.AddDays(1).AddSeconds(-1)
        ' Counts only rows for the operator held in the OperateurEnCours setting.
        camCurrentPanierCount = GetCount(currentDay, tomorrow, My.MySettings.Default.OperateurEnCours)
        RaiseEvent CurrentPanierCountChanged(Nothing, EventArgs.Empty)
        ' Set last, so if GetCount throws the old day is kept and the next timer tick tries again.
        CurrentPanierDay = Date.Now.Date
    End Sub

    Private Shared ReadOnly Property DatabasePath As String
        Get
            ' The database file sits in the project folder from settings, so changing PathProjet
            ' points every later call at a different file.
            Return IO.Path.Combine(My.MySettings.Default.PathProjet, ResourceStrings.GetString(124327))
        End Get
    End Property

    Private Shared Function GetDatabaseConnection() As System.Data.SQLite.SQLiteConnection
        ' The database is created on demand the first time any method needs a connection.
        If Not IO.File.Exists(DatabasePath) Then
            CreateDatabase()
        End If
        ' The connection is returned already open, and the caller owns it. Every caller in this
        ' class disposes it with Using.
        Dim connection = New System.Data.SQLite.SQLiteConnection(New SQLite.SQLiteConnectionStringBuilder With {.DataSource = DatabasePath}.ToString())
        connection.Open()
        Return connection
    End Function

    Private Shared Sub CreateDatabase()
        ' CreateFile leaves an empty file. The schema command below then runs on its own
        ' short-lived connection.
        System.Data.SQLite.SQLiteConnection.CreateFile(DatabasePath)
        Dim customQueryStr = ResourceStrings.GetString(124356)
        Using connection = New System.Data.SQLite.SQLiteConnection(New SQLite.SQLiteConnectionStringBuilder With {.DataSource = DatabasePath}.ToString())
            connection.Open()
            Using customQueryCmd = New SQLite.SQLiteCommand(customQueryStr, connection)
                customQueryCmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Next basket id for the current operator. If the query returns DBNull, as with no matching
    ''' rows, it yields 1; otherwise the scalar plus one, for example 7 becomes 8. The result is an
    ''' Object, so the addition is late-bound.
    ''' </summary>
    Private Shared Function GetNewIds(connnection As System.Data.SQLite.SQLiteConnection) As Object
        Using customQueryCmd = New SQLite.SQLiteCommand(ResourceStrings.GetString(126418), connnection)
            Dim prmtOperateurId = customQueryCmd.Parameters.AddWithValue(ResourceStrings.GetString(126537), My.MySettings.Default.OperateurEnCours)
            Dim newId = customQueryCmd.ExecuteScalar
            Return If(IsDBNull(newId), 1, newId + 1)
        End Using
    End Function

    Public Shared Sub AddPanier(entries As List(Of Entry))

        ' The machine serial is what fills the second "operator" parameter below. The
        ' OperateurEnCours setting fills the operator-id parameter.
        Dim currentOperator = SystemHelper.GetMachineSerial()
        Using connection = GetDatabaseConnection()
            Dim newId = GetNewIds(connection)
            ' Every entry in this call shares one GPS time and one position, read once. A
            ' Frm_NORMENIA must be open, or First throws before anything is written.
            Dim gpsDateTime = Linq.Enumerable.First(Of Frm_NORMENIA)(Linq.Enumerable.OfType(Of Frm_NORMENIA)(Application.OpenForms))._valvobexMobileMap.MobileGPS().GetDateTime()
            ' Date.MinValue is treated as "no GPS fix", and nothing is inserted in that case.
            If gpsDateTime = Date.MinValue Then
                Throw New ApplicationException(LocalizedStrings.AucunePositionGPSImpossibleDAjouterLePanier)
            End If
            ' Rows are stored in UTC, matching the query methods below, which convert their bounds
            ' to UTC before comparing.
            Dim dateTimeUTC = gpsDateTime.ToUniversalTime()
            Dim coord As Geometries.Coordinate = Linq.Enumerable.First(Of Frm_NORMENIA)(Linq.Enumerable.OfType(Of Frm_NORMENIA)(Application.OpenForms))._valvobexMobileMap.MobileGPS().GetWGS84Coordinate()
            ' A missing coordinate, or one whose X or Y is NaN, is rejected just like a missing
            ' time.
            If coord Is Nothing OrElse Double.IsNaN(coord.X) OrElse Double.IsNaN(coord.Y) Then
                Throw New ApplicationException(LocalizedStrings.AucunePositionGPSImpossibleDAjouterLePanier)
            End If
            Dim query = ResourceStrings.GetString(126556)
            Using customInsertCmd = New SQLite.SQLiteCommand(query, connection)
                ' Parameters are created once and only their values are reassigned per entry, so
                ' one command object serves every row.
                Dim idMachinePrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127280), DbType.[String])
                Dim operatorPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127305), DbType.[String])
                Dim operatorIdPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(126537), DbType.[String])
                Dim panierIdPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127326), DbType.Int32)
                Dim datePrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127345), DbType.DateTime)
                Dim latPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127372), DbType.Double)
                Dim lonPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127391), DbType.Double)
                Dim speciesPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127412), DbType.[String])
                Dim productPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127429), DbType.[String])
                Dim destinationPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127446), DbType.[String])
                Dim basketVolumePrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127471), DbType.[Int32])
                Dim volumePrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127498), DbType.[Int32])
                Dim blockNumberPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127513), DbType.[String])
                Dim sectorPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127526), DbType.[String])
                Dim contractorPrmt = customInsertCmd.Parameters.Add(ResourceStrings.GetString(127541), DbType.[String])
                ' Every row gets the same basket id, time and position. Rows are executed one at a
                ' time without a transaction, so an exception partway leaves the earlier rows
                ' stored.
                For Each panierEntry In entries
                    customInsertCmd.Parameters(ResourceStrings.GetString(127280)).Value = My.MySettings.Default.IdMAchine
                    customInsertCmd.Parameters(ResourceStrings.GetString(127305)).Value = currentOperator
                    customInsertCmd.Parameters(ResourceStrings.GetString(126537)).Value = My.MySettings.Default.OperateurEnCours
                    customInsertCmd.Parameters(ResourceStrings.GetString(127326)).Value = newId
                    customInsertCmd.Parameters(ResourceStrings.GetString(127345)).Value = dateTimeUTC
                    ' Y goes to the latitude parameter and X to the longitude parameter of the
                    ' WGS84 coordinate.
                    customInsertCmd.Parameters(ResourceStrings.GetString(127372)).Value = coord.Y
                    customInsertCmd.Parameters(ResourceStrings.GetString(127391)).Value = coord.X
                    customInsertCmd.Parameters(ResourceStrings.GetString(127412)).Value = panierEntry.Species
                    customInsertCmd.Parameters(ResourceStrings.GetString(127429)).Value = panierEntry.Product
                    customInsertCmd.Parameters(ResourceStrings.GetString(127446)).Value = panierEntry.Destination
                    customInsertCmd.Parameters(ResourceStrings.GetString(127471)).Value = My.MySettings.Default.PanierBasketVolume
                    customInsertCmd.Parameters(ResourceStrings.GetString(127498)).Value = panierEntry.Volume
                    customInsertCmd.Parameters(ResourceStrings.GetString(127513)).Value = My.MySettings.Default.PanierBlockNumber
                    customInsertCmd.Parameters(ResourceStrings.GetString(127526)).Value = My.MySettings.Default.PanierSector
                    customInsertCmd.Parameters(ResourceStrings.GetString(127541)).Value = My.MySettings.Default.PanierContractor
                    Dim customInsertCmdRetval = customInsertCmd.ExecuteNonQuery
                Next panierEntry
            End Using
        End Using
        ' Called after the connection is disposed. Listeners to CurrentPanierCountChanged then see
        ' the new total.
        UpdateCurrentPaniereCount()
    End Sub

    ''' <summary>
    ''' Counts across all operators. The local bounds are converted to UTC to match stored dates,
    ''' and the scalar is converted to Integer on return.
    ''' </summary>
    Public Shared Function GetCount(lower As Date, upper As Date) As Integer
        Using connection = GetDatabaseConnection()
            Using cmd = New SQLite.SQLiteCommand(ResourceStrings.GetString(127564), connection)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127808), lower.ToUniversalTime)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127821), upper.ToUniversalTime)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same as the overload above, with an extra filter on the given operator.
    ''' UpdateCurrentPaniereCount uses this overload.
    ''' </summary>
    Public Shared Function GetCount(lower As Date, upper As Date, [operator] As String) As Integer
        Using connection = GetDatabaseConnection()
            Using cmd = New SQLite.SQLiteCommand(ResourceStrings.GetString(127834), connection)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127808), lower.ToUniversalTime)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127821), upper.ToUniversalTime)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(126537), [operator])
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The adapter fills a DataTable that stays usable after the connection is closed, so callers
    ''' can bind it freely.
    ''' </summary>
    Public Shared Function GetDataTable(lower As Date, upper As Date) As DataTable
        Using connection = GetDatabaseConnection()
            Using cmd = New SQLite.SQLiteCommand(ResourceStrings.GetString(128124), connection)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127808), lower.ToUniversalTime)
                cmd.Parameters.AddWithValue(ResourceStrings.GetString(127821), upper.ToUniversalTime)
                Using adapter = New SQLite.SQLiteDataAdapter(cmd)
                    Dim dt = New DataTable
                    adapter.Fill(dt)
                    Return dt
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reads only the first row the query returns, and gives Nothing when there is none.
    ''' </summary>
    Public Shared Function GetLastPanier() As Entry
        Using connection = GetDatabaseConnection()
            Using cmd = New SQLite.SQLiteCommand(ResourceStrings.GetString(128892), connection)
                Using reader = cmd.ExecuteReader()
                    If Not reader.Read Then
                        Return Nothing
                    End If
                    Dim species = reader(ResourceStrings.GetString(129062))
                    Dim product = reader(ResourceStrings.GetString(10741))
                    Dim destination = reader(ResourceStrings.GetString(566))
                    Dim volume = reader(ResourceStrings.GetString(56575))
                    ' Reader values are Objects converted implicitly to the constructor's types. A
                    ' DBNull in any column makes that conversion throw.
                    Return New Entry(species, product, destination, volume)
                End Using

            End Using
        End Using
    End Function

    ''' <summary>
    ''' Immutable set of values for one basket row. The settings-based and GPS-based columns are
    ''' added by AddPanier, not carried here.
    ''' </summary>
    Public Class Entry
        Public Sub New(species As String, product As String, destination As String, volume As Integer)
            Me.Species = species
            Me.Product = product
            Me.Destination = destination
            Me.Volume = volume
        End Sub

        Public ReadOnly Property Species As String
        Public ReadOnly Property Product As String
        Public ReadOnly Property Destination As String
        Public ReadOnly Property Volume As Integer
    End Class
End Class
End Namespace
