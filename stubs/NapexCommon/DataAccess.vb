' Stand-in for NapexCommon.DataAccess, the maker's database helper (written from its callers in
' Armory). SQL Server cannot run here, so its types (SQL, SQLServer, SQLDatabase) keep each
' database as an SQLite file: "Data Source=<folder>;Initial Catalog=<name>;..." is the file
' <folder>/<name> under the current folder; a file that does not exist fails to open, as an
' unreachable server would. "BACKUP DATABASE name TO DISK = 'path'" copies that file. The Compact
' types (SQLCE, SqlServerCe) go through the System.Data.SqlServerCe stand-in. Each call opens a
' connection and closes it. Rows come back raw (Int64, Double, String, Byte(), DBNull) into
' DataTable columns of type Object, with no conversion by declared column type.

Public Class DataAccess

    Public Enum enumDBType
        SQL
        SQLServer
        SQLDatabase
        SQLCE
        SqlServerCe
    End Enum

    Private Shared ReadOnly BackupPattern As New Text.RegularExpressions.Regex(
        "^\s*BACKUP\s+DATABASE\s+(\[[^\]]+\]|\S+)\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')*)'\s*;?\s*$",
        Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)

    Private Shared ReadOnly InitLock As New Object
    Private Shared Initialized As Boolean

    Private ReadOnly mDBType As enumDBType
    Private ReadOnly mConnectionString As String

    ''' <summary>The third argument (callers pass True for Compact, False for SQL Server) changes nothing here.</summary>
    Public Sub New(ByVal DBType As enumDBType, ByVal ConnectionString As String, Optional ByVal Flag As Boolean = False)
        mDBType = DBType
        mConnectionString = ConnectionString
    End Sub

    Private ReadOnly Property IsCompact As Boolean
        Get
            Return mDBType = enumDBType.SQLCE OrElse mDBType = enumDBType.SqlServerCe
        End Get
    End Property

    ''' <summary>
    ''' The SQLite file standing in for a SQL Server database: Data Source is a folder (relative to
    ''' the current folder), Initial Catalog the file in it; backslashes become slashes.
    ''' </summary>
    Public Shared Function DatabaseFileFor(ByVal ConnectionString As String) As String
        Return Path.Combine(ServerFolderOf(ConnectionString), CatalogOf(ConnectionString))
    End Function

    Private Shared Function ConnectionPart(ByVal ConnectionString As String, ByVal Key As String) As String
        Dim b As New Common.DbConnectionStringBuilder()
        b.ConnectionString = If(ConnectionString, "")
        Dim value As Object = Nothing
        If Not b.TryGetValue(Key, value) OrElse value Is Nothing OrElse value.ToString().Trim() = "" Then
            Throw New ArgumentException("The connection string names no " & Key & ".")
        End If
        Return value.ToString().Trim().Replace("\"c, "/"c)
    End Function

    Private Shared Function ServerFolderOf(ByVal ConnectionString As String) As String
        Return ConnectionPart(ConnectionString, "Data Source")
    End Function

    Private Shared Function CatalogOf(ByVal ConnectionString As String) As String
        Return ConnectionPart(ConnectionString, "Initial Catalog")
    End Function

    Friend Shared Sub EnsureSqlite()
        SyncLock InitLock
            If Not Initialized Then
                SQLitePCL.Batteries_V2.Init()
                Initialized = True
            End If
        End SyncLock
    End Sub

    ''' <summary>An unpooled connection string (so the file is free after Close) for an existing file.</summary>
    Friend Shared Function SqliteConnectionString(ByVal FilePath As String, ByVal Mode As SqliteOpenMode) As String
        Dim b As New SqliteConnectionStringBuilder()
        b.DataSource = FilePath
        b.Mode = Mode
        b.Pooling = False
        Return b.ToString()
    End Function

    ''' <summary>Opens a connection, hands it to Work, closes it.</summary>
    Private Function WithConnection(Of T)(ByVal Work As Func(Of SqliteConnection, T)) As T
        If IsCompact Then
            Using ce As New Global.System.Data.SqlServerCe.SqlCeConnection(mConnectionString)
                ce.Open()
                Return Work(ce.SqliteConnection)
            End Using
        End If
        Dim file As String = DatabaseFileFor(mConnectionString)
        If Not IO.File.Exists(file) Then
            Throw New InvalidOperationException("Cannot open database """ & CatalogOf(mConnectionString) & """ on server """ & ServerFolderOf(mConnectionString) & """: no database file " & file & ".")
        End If
        EnsureSqlite()
        Using c As New SqliteConnection(SqliteConnectionString(file, SqliteOpenMode.ReadWrite))
            c.Open()
            Return Work(c)
        End Using
    End Function

    Private Shared Function NewCommand(ByVal c As SqliteConnection, ByVal Sql As String, ByVal Parameters As IDictionary(Of String, Object)) As SqliteCommand
        Dim cmd As SqliteCommand = c.CreateCommand()
        cmd.CommandText = Sql
        If Parameters IsNot Nothing Then
            For Each p As KeyValuePair(Of String, Object) In Parameters
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
        End If
        Return cmd
    End Function

    Public Function ExecuteQuery(ByVal Sql As String) As DataSet
        Return ExecuteQuery(Sql, Nothing)
    End Function

    ''' <summary>ExecuteQuery with named parameters (e.g. "@id").</summary>
    Friend Function ExecuteQuery(ByVal Sql As String, ByVal Parameters As IDictionary(Of String, Object)) As DataSet
        Return WithConnection(Function(c)
                                  Dim ds As New DataSet("NewDataSet")
                                  Using cmd As SqliteCommand = NewCommand(c, Sql, Parameters)
                                      Using r As SqliteDataReader = cmd.ExecuteReader()
                                          Do
                                              ds.Tables.Add(ReadTable(r, If(ds.Tables.Count = 0, "Table", "Table" & ds.Tables.Count)))
                                          Loop While r.NextResult()
                                      End Using
                                  End Using
                                  Return ds
                              End Function)
    End Function

    Private Shared Function ReadTable(ByVal r As SqliteDataReader, ByVal Name As String) As DataTable
        Dim t As New DataTable(Name)
        For i As Integer = 0 To r.FieldCount - 1
            Dim baseName As String = r.GetName(i)
            If String.IsNullOrEmpty(baseName) Then baseName = "Column" & (i + 1)
            Dim colName As String = baseName
            Dim n As Integer = 1
            While t.Columns.Contains(colName)
                colName = baseName & n
                n += 1
            End While
            t.Columns.Add(colName, GetType(Object))
        Next
        While r.Read()
            Dim values(r.FieldCount - 1) As Object
            For i As Integer = 0 To r.FieldCount - 1
                values(i) = r.GetValue(i)
            Next
            t.Rows.Add(values)
        End While
        t.AcceptChanges()
        Return t
    End Function

    ''' <summary>Returns the number of rows changed (-1 for a BACKUP DATABASE, as SQL Server reports it).</summary>
    Public Function ExecuteNonQuery(ByVal Sql As String) As Integer
        Return ExecuteNonQuery(Sql, Nothing)
    End Function

    Public Function ExecuteNonQuery(ByVal Sql As String, ByVal Parameters As IDictionary(Of String, Object)) As Integer
        If Not IsCompact AndAlso Sql IsNot Nothing Then
            Dim m As Text.RegularExpressions.Match = BackupPattern.Match(Sql)
            If m.Success Then Return BackUp(m.Groups(1).Value, m.Groups(2).Value.Replace("''", "'"))
        End If
        Return WithConnection(Function(c)
                                  Using cmd As SqliteCommand = NewCommand(c, Sql, Parameters)
                                      Return cmd.ExecuteNonQuery()
                                  End Using
                              End Function)
    End Function

    ''' <summary>BACKUP DATABASE: copies the named database's file (on this connection's server folder) to the target path.</summary>
    Private Function BackUp(ByVal DBName As String, ByVal Target As String) As Integer
        DBName = DBName.Trim()
        If DBName.StartsWith("[") AndAlso DBName.EndsWith("]") Then DBName = DBName.Substring(1, DBName.Length - 2)
        Dim source As String = Path.Combine(ServerFolderOf(mConnectionString), DBName.Replace("\"c, "/"c))
        If Not IO.File.Exists(source) Then
            Throw New InvalidOperationException("Database '" & DBName & "' does not exist. BACKUP DATABASE is terminating abnormally.")
        End If
        IO.File.Copy(source, Target.Replace("\"c, "/"c), True)
        Return -1
    End Function

    Public Function executeScalar(ByVal Sql As String) As Object
        Return executeScalar(Sql, Nothing)
    End Function

    Friend Function executeScalar(ByVal Sql As String, ByVal Parameters As IDictionary(Of String, Object)) As Object
        Return WithConnection(Function(c)
                                  Using cmd As SqliteCommand = NewCommand(c, Sql, Parameters)
                                      Return cmd.ExecuteScalar()
                                  End Using
                              End Function)
    End Function

End Class
