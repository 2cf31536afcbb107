' Stands in for SQL Server: the ADO.NET provider factory and the connection, over a SQLite database file that
' is created from the T-SQL schema files of a folder on first use.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Provider factory registered under the invariant name "SqlServerStandIn" in the system.data section of an
''' application's configuration, so that DbProviderFactories.GetFactory finds it.
''' </summary>
Public NotInheritable Class StandInProviderFactory
    Inherits DbProviderFactory

    ''' <summary>The single instance DbProviderFactories hands out.</summary>
    Public Shared ReadOnly Instance As StandInProviderFactory = New StandInProviderFactory()

    Public Overrides Function CreateConnection() As DbConnection
        Return New StandInConnection()
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New StandInCommand()
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New StandInParameter()
    End Function
End Class

''' <summary>
''' A connection to a SQLite file that behaves like a SQL Server session: "Data Source=&lt;file&gt;;Schema=&lt;folder&gt;".
''' When the file does not exist, Open creates it by running every *.sql file of the Schema folder in name
''' order, batch by batch (batches are separated by lines holding only GO). #temp tables live as long as the
''' connection is open.
''' </summary>
Public Class StandInConnection
    Inherits DbConnection

#Region "Fields"
    Private mcConnectionString As String = ""
    Private mcDataSource As String = ""
    Private moSqlite As SqliteConnection
    Friend moEngine As TSqlEngine
#End Region

#Region "Constructors"
    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(TSqlPlusFunction))
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(pcConnectionString As String)
        mcConnectionString = pcConnectionString
    End Sub
#End Region

#Region "Properties"
    Public Overrides Property ConnectionString As String
        Get
            Return mcConnectionString
        End Get
        Set(value As String)
            mcConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return Path.GetFileNameWithoutExtension(mcDataSource)
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return mcDataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return "SQL Server stand-in on SQLite " & SqliteConnection.SQLiteVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return If(moSqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
        End Get
    End Property
#End Region

#Region "Open / Close"
    ''' <summary>Opens the SQLite file, creating it from the schema folder when it does not exist yet.</summary>
    Public Overrides Sub Open()
        Dim loBuilder As New DbConnectionStringBuilder() With {.ConnectionString = mcConnectionString}
        Dim lcSchema As String = If(loBuilder.ContainsKey("Schema"), CStr(loBuilder("Schema")), Nothing)
        Dim llNew As Boolean

        mcDataSource = CStr(loBuilder("Data Source"))
        llNew = Not File.Exists(mcDataSource)
        moSqlite = New SqliteConnection("Data Source=" & mcDataSource & ";Enlist=N")
        moSqlite.Open()
        moEngine = New TSqlEngine(moSqlite)
        If llNew AndAlso lcSchema IsNot Nothing Then
            Try
                For Each lcFile As String In Directory.GetFiles(lcSchema, "*.sql").OrderBy(Function(x) x, StringComparer.Ordinal)
                    For Each lcBatch As String In SplitBatches(File.ReadAllText(lcFile))
                        moEngine.Execute(lcBatch, New Dictionary(Of String, Object))
                    Next
                Next
            Catch
                ' A half-built database is removed so that the next Open builds it again.
                Close()
                File.Delete(mcDataSource)
                Throw
            End Try
        End If
    End Sub

    Public Overrides Sub Close()
        If moSqlite IsNot Nothing Then moSqlite.Dispose()
        moSqlite = Nothing
        moEngine = Nothing
    End Sub

    ''' <summary>Splits a script into batches at lines that hold only GO.</summary>
    Private Shared Function SplitBatches(pcScript As String) As List(Of String)
        Dim loBatches As New List(Of String)
        Dim loCurrent As New Text.StringBuilder()

        For Each lcLine As String In pcScript.Split({vbLf}, StringSplitOptions.None)
            If lcLine.Trim().Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                loBatches.Add(loCurrent.ToString())
                loCurrent.Clear()
            Else
                loCurrent.AppendLine(lcLine.TrimEnd(ChrW(13)))
            End If
        Next
        loBatches.Add(loCurrent.ToString())
        Return loBatches.Where(Function(x) x.Trim() <> "").ToList()
    End Function
#End Region

#Region "Commands and transactions"
    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New StandInCommand() With {.Connection = Me}
    End Function

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Throw New NotSupportedException("The SQL Server stand-in has no explicit transactions.")
    End Function

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Throw New NotSupportedException("The SQL Server stand-in has one database per file.")
    End Sub
#End Region

End Class
