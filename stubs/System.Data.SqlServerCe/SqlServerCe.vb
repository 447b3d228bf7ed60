' Stand-in for Microsoft SQL Server Compact (System.Data.SqlServerCe), which is Windows-only:
' the database file named by "Data Source=<path>;" is an SQLite file, reached through
' Microsoft.Data.Sqlite over the system's libsqlite3. Only what Armory calls is here:
' SqlCeConnection, SqlCeCommand and SqlCeEngine. Backslashes in the path become slashes.
' Open fails where the file does not exist; CreateDatabase fails where it does.

Namespace System.Data.SqlServerCe

    ''' <summary>Reads the file path out of a Compact connection string and opens SQLite on it.</summary>
    Friend Module CeFile

        Private ReadOnly InitLock As New Object
        Private Initialized As Boolean

        ''' <summary>Hooks Microsoft.Data.Sqlite to the system's libsqlite3 (once).</summary>
        Friend Sub EnsureSqlite()
            SyncLock InitLock
                If Not Initialized Then
                    SQLitePCL.Batteries_V2.Init()
                    Initialized = True
                End If
            End SyncLock
        End Sub

        ''' <summary>The "Data Source" of the connection string, with \ turned into /.</summary>
        Friend Function PathOf(ByVal ConnectionString As String) As String
            Dim b As New System.Data.Common.DbConnectionStringBuilder()
            b.ConnectionString = If(ConnectionString, "")
            Dim value As Object = Nothing
            If Not b.TryGetValue("Data Source", value) OrElse value Is Nothing OrElse value.ToString().Trim() = "" Then
                Throw New ArgumentException("The connection string names no Data Source: " & ConnectionString)
            End If
            Return value.ToString().Trim().Replace("\"c, "/"c)
        End Function

        ''' <summary>An unpooled SQLite connection string (so the file is not held after Close).</summary>
        Friend Function SqliteConnectionString(ByVal FilePath As String, ByVal Mode As Microsoft.Data.Sqlite.SqliteOpenMode) As String
            Dim b As New Microsoft.Data.Sqlite.SqliteConnectionStringBuilder()
            b.DataSource = FilePath
            b.Mode = Mode
            b.Pooling = False
            Return b.ToString()
        End Function

    End Module

    Public Class SqlCeConnection
        Implements IDisposable

        Private ReadOnly mConnectionString As String
        Private mSqlite As Microsoft.Data.Sqlite.SqliteConnection

        Public Sub New(ByVal ConnectionString As String)
            mConnectionString = ConnectionString
        End Sub

        Public ReadOnly Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
        End Property

        ''' <summary>The SQLite connection underneath, once open (NapexCommon.DataAccess reads through it).</summary>
        Public ReadOnly Property SqliteConnection As Microsoft.Data.Sqlite.SqliteConnection
            Get
                Return mSqlite
            End Get
        End Property

        ''' <summary>Opens the existing file read-write; throws where it does not exist.</summary>
        Public Sub Open()
            If mSqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            CeFile.EnsureSqlite()
            Dim path As String = CeFile.PathOf(mConnectionString)
            If Not File.Exists(path) Then
                Throw New FileNotFoundException("The database file cannot be found. Check the path to the database. [ File name = " & path & " ]", path)
            End If
            Dim c As New Microsoft.Data.Sqlite.SqliteConnection(CeFile.SqliteConnectionString(path, Microsoft.Data.Sqlite.SqliteOpenMode.ReadWrite))
            c.Open()
            mSqlite = c
        End Sub

        Public Sub Close()
            If mSqlite IsNot Nothing Then
                mSqlite.Dispose()
                mSqlite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    Public Class SqlCeCommand

        Public Property Connection As SqlCeConnection
        Public Property CommandText As String

        Public Sub New()
        End Sub

        ''' <summary>Runs CommandText on the open connection; returns the rows changed.</summary>
        Public Function ExecuteNonQuery() As Integer
            If Connection Is Nothing OrElse Connection.SqliteConnection Is Nothing Then
                Throw New InvalidOperationException("ExecuteNonQuery requires an open connection.")
            End If
            Using cmd As Microsoft.Data.Sqlite.SqliteCommand = Connection.SqliteConnection.CreateCommand()
                cmd.CommandText = CommandText
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

    Public Class SqlCeEngine

        Private ReadOnly mConnectionString As String

        Public Sub New(ByVal ConnectionString As String)
            mConnectionString = ConnectionString
        End Sub

        ''' <summary>Creates the empty database file; throws where it exists already.</summary>
        Public Sub CreateDatabase()
            CeFile.EnsureSqlite()
            Dim path As String = CeFile.PathOf(mConnectionString)
            If File.Exists(path) Then
                Throw New IOException("The database file already exists. [ File name = " & path & " ]")
            End If
            ' A zero-length file is an empty SQLite database; CreateNew refuses to overwrite.
            Using fs As New FileStream(path, FileMode.CreateNew, FileAccess.Write)
            End Using
        End Sub

    End Class

End Namespace
