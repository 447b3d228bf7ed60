' The database administrator's step for the SQL Server stand-in (NapexCommon.DataAccess keeps a
' SQL Server database as an SQLite file): makes the main database's file where DataAccess looks
' for it (Data Source folder under the current folder, Initial Catalog file in it) and runs every
' <data name="CreateTable..."> script of the program's Resources.resx on it.
' Usage: mono MakeMainDatabase.exe <Resources.resx> "<SQL Server connection string>"

Public NotInheritable Class MainDatabase

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Makes the database file and its tables; returns False (and touches nothing) where the file
    ''' exists already. A script that fails removes the half-made file and throws.
    ''' </summary>
    Public Shared Function Create(ByVal ResxPath As String, ByVal ConnectionString As String) As Boolean
        Dim scripts As List(Of String) = CreateTableScripts(ResxPath)
        If scripts.Count = 0 Then Throw New InvalidDataException("No CreateTable scripts in " & ResxPath)
        Dim file As String = NapexCommon.DataAccess.DatabaseFileFor(ConnectionString)
        If IO.File.Exists(file) Then Return False
        Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(file))
        Directory.CreateDirectory(folder)
        SQLitePCL.Batteries_V2.Init()
        Dim b As New SqliteConnectionStringBuilder()
        b.DataSource = file
        b.Mode = SqliteOpenMode.ReadWriteCreate
        b.Pooling = False
        Try
            Using c As New SqliteConnection(b.ToString())
                c.Open()
                Using t As SqliteTransaction = c.BeginTransaction()
                    For Each s As String In scripts
                        Using cmd As SqliteCommand = c.CreateCommand()
                            cmd.Transaction = t
                            cmd.CommandText = s
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    t.Commit()
                End Using
            End Using
        Catch
            If IO.File.Exists(file) Then IO.File.Delete(file)
            Throw
        End Try
        Return True
    End Function

    ''' <summary>The values of the resx's data entries whose names start with "CreateTable", in file order.</summary>
    Public Shared Function CreateTableScripts(ByVal ResxPath As String) As List(Of String)
        Dim doc As New Xml.XmlDocument()
        doc.XmlResolver = Nothing
        doc.Load(ResxPath)
        Dim result As New List(Of String)
        For Each node As Xml.XmlElement In doc.SelectNodes("/root/data")
            If node.GetAttribute("name").StartsWith("CreateTable", StringComparison.Ordinal) Then
                Dim v As Xml.XmlNode = node.SelectSingleNode("value")
                If v IsNot Nothing AndAlso v.InnerText.Trim() <> "" Then result.Add(v.InnerText)
            End If
        Next
        Return result
    End Function

End Class

Friend Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("Usage: MakeMainDatabase <Resources.resx> ""<SQL Server connection string>""")
            Return 2
        End If
        Try
            Dim file As String = NapexCommon.DataAccess.DatabaseFileFor(args(1))
            If MainDatabase.Create(args(0), args(1)) Then
                Console.WriteLine("Created the main database " & Path.GetFullPath(file))
            Else
                Console.WriteLine("The main database " & Path.GetFullPath(file) & " exists already; left as it is.")
            End If
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("MakeMainDatabase failed: " & NapexCommon.Utilities.getFullErrorMessage(ex))
            Return 1
        End Try
    End Function

End Module
