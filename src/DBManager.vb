' Wraps one DataAccess connection, to SQL Server or to a SQL Server CE file, and builds SQL text
' by joining strings, with single quotes doubled by SqlText. It reads and writes assets,
' employees, users, qualifications, locations and logs. It also runs a mobile cycle.
' CreateSQLCEDatabase builds the CE file from resource scripts, and PopulateCEDB copies main
' tables into it. Local edits set RowTransferred to 0, and SyncMobileToMainDB later pushes those
' dirty rows back through InsertTableRowsToSqlServer and replays deletions logged in
' DeletedMobily. Most methods share the oDS field for query results, catch every exception, log it
' and return the type's default (False, 0 or Nothing).
Imports System.IO
Imports System.Data.SqlServerCe
Imports NapexCommon
Imports NorthernApex.Logger
Imports system.Collections
Imports System.Collections.Generic

''' <summary>
''' Each instance talks to one database through DA. The sync and copy methods also open extra
''' DBManager instances for the mobile file and for the main database named by
''' My.Settings.SQLConnectionString.
''' </summary>
Public Class DBManager

    ''' <summary>
    ''' Set only by a constructor. The constructors log a failed DataAccess construction instead of
    ''' throwing, so DA can stay Nothing. Each later call on that instance then fails inside its own
    ''' Try and returns its default.
    ''' </summary>
    Public DA As DataAccess
    ''' <summary>
    ''' Holds the DataSet from the most recent query by many methods, and each query replaces it.
    ''' Rows already handed to a caller keep their own DataTable and stay readable.
    ''' </summary>
    Private oDS As DataSet

    ''' <summary>
    ''' Builds an SQL Server connection string from the four DB settings through
    ''' CreateConnectionString.
    ''' </summary>
    Public Sub New()

        Try
            DA = New DataAccess(DataAccess.enumDBType.SQL, CreateConnectionString(My.Settings.DBServerName, My.Settings.DBName, My.Settings.DBUserID, My.Settings.DBPassWord), False)

        Catch ex As Exception
            AppLogger.LogMsg(NorthernApex.Logger.LogLevel.ERR, "Exception in DBManager.New: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' CS is used exactly as given. useCompact selects the SQLCE type and passes True as the third
    ''' DataAccess argument; otherwise the SQL type gets False. The sync methods call this with
    ''' "Data Source=&lt;SQLCEFileLocation&gt;;" for the mobile file and with
    ''' My.Settings.SQLConnectionString for the main database.
    ''' </summary>
    Public Sub New(ByVal CS As String, Optional ByVal useCompact As Boolean = False)

        Try
            If useCompact = False Then
                DA = New DataAccess(DataAccess.enumDBType.SQL, CS, False)
            Else
                DA = New DataAccess(DataAccess.enumDBType.SQLCE, CS, True)
            End If

        Catch ex As Exception
            AppLogger.LogMsg(NorthernApex.Logger.LogLevel.ERR, "Exception in DBManager.New: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Same as the default constructor, but the server, database and credentials come from the
    ''' caller instead of My.Settings.
    ''' </summary>
    Public Sub New(ByVal DBServer As String, ByVal DBName As String, ByVal DBUserID As String, ByVal DBPW As String)

        Try
            DA = New DataAccess(DataAccess.enumDBType.SQL, CreateConnectionString(DBServer, DBName, DBUserID, DBPW), False)
        Catch ex As Exception
            AppLogger.LogMsg(NorthernApex.Logger.LogLevel.ERR, "Exception in DBManager.New: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Sub


    ''' <summary>
    ''' BackUpDatabase treats BackUpDir as the full target path. It returns True when the call
    ''' reports -1, as SQL Server does for a BACKUP statement.
    ''' </summary>
    Public Function BackUpDatabase(ByVal BackUpDir As String) As Boolean

        Dim sSQL As String = ""
        Dim ReturnVal As Integer = 0

        Try
            ' The database name always comes from My.Settings.DBName, whichever connection DA
            ' uses. Only the path is escaped, so a path containing O'Brien goes out as 'O''Brien'.
            sSQL = "BackUp Database " & My.Settings.DBName & " To disk = '" & SqlText(BackUpDir) & "'"
            ReturnVal = DA.ExecuteNonQuery(sSQL)

            Return (ReturnVal = -1)

        Catch x As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.gethistory: {0}", x.Message)
            ' Unlike most methods here, failures reach the caller: the exception is wrapped in a
            ' new one whose message names the current method, taken from the stack frame.
            Throw New Exception("Error in " + New StackFrame().GetMethod().Name + "().", x)

        End Try

    End Function

    ''' <summary>
    ''' MobileRecordsToTransfer reads the mobile file through GetDirtyRowsFromSQLCE and returns True
    ''' at the first table holding an untransferred row (RowTransferred NULL or 0). Without a mobile
    ''' file it returns False. On an exception it logs and returns False.
    ''' </summary>
    Public Function MobileRecordsToTransfer() As Boolean

        Dim Result As Boolean = False

        Try

            If Not File.Exists(My.Settings.SQLCEFileLocation) Then Return False
            ' Tables are checked in DBTables order, and the scan stops at the first table with a
            ' dirty row.
            For Each s As String In DBTables
                Dim rows As DataRowCollection = GetDirtyRowsFromSQLCE(s)
                ' GetDirtyRowsFromSQLCE returns Nothing after logging a failed query. Such a table
                ' is skipped, so it cannot make this method return True.
                If rows IsNot Nothing Then
                    If rows.Count > 0 Then
                        Return True
                    End If
                End If
            Next

            Return False

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error in MobileRecordsToTransfer:  " + Utilities.getFullErrorMessage(ex))
        End Try

        ' Result is never changed, so this line is reached only through the catch and gives False.
        Return Result

    End Function

    ''' <summary>
    ''' CreateSQLCEDatabase creates the mobile file at SQLCEFileLocation and builds its tables from
    ''' resource scripts. It returns True only after every script has run and the optional copy is
    ''' done. If a transfer the user chose leaves rows behind, or the old file can't be deleted (with
    ''' a message), it keeps the old file and returns False. If a script fails, it shows the
    ''' error, writes the failing CommandText to the console and returns False.
    ''' </summary>
    Public Function CreateSQLCEDatabase(ByVal CreateNewDB As Boolean, ByVal CopyData As Boolean) As Boolean

        ' The engine and the connection share this string. The engine creates the file, and the
        ' connection then runs the table scripts inside it.
        Dim conStr As String = "Data Source=" & My.Settings.SQLCEFileLocation & ";"
        Dim sqlconnect As New SqlCeConnection(conStr)
        Dim sqlCmd As New SqlCeCommand
        Dim engine As New SqlCeEngine(conStr)

        ' With CreateNewDB False nothing is deleted. If the file is already there, CreateDatabase
        ' below raises an error, which the lower catch shows before the function returns False.
        If CreateNewDB = True Then
            Try
                If File.Exists(My.Settings.SQLCEFileLocation) Then
                    If MobileRecordsToTransfer() Then
                        If MsgBox("There are records to transfer back to the main database.  You must do that before creating the mobile database.  Would you like to transfer records? " + vbCrLf + "(If you choose now, the data will be lost", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ' The sync runs on this same instance. It shows its own messages, and
                            ' the second check below decides whether any rows stayed behind.
                            Me.SyncMobileToMainDB()
                            If MobileRecordsToTransfer() Then Exit Function
                        End If
                    End If
                    ' The file is deleted when the user declines the transfer, or after a transfer
                    ' that left no rows behind.
                    File.Delete(My.Settings.SQLCEFileLocation)
                End If
            Catch ex As Exception
                MsgBox("Can't delete existing mobile database to create a new one.  Please either delete manually, or find out what is using it and stop it.  Location = " & My.Settings.SQLCEFileLocation)
                Exit Function
            End Try
        End If

        Try
            ' The file must exist before the connection can open, so CreateDatabase comes first.
            engine.CreateDatabase()

            sqlCmd.Connection = sqlconnect
            sqlconnect.Open()

            ' Each script runs on the one open connection in this fixed order. A failing script
            ' stops the rest, and tables created before it stay in the file.
            sqlCmd.CommandText = My.Resources.Resources.CreateTableAssetQualXRef
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableAssets
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableAssetTypes
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableEmployeeQualXRef
            sqlCmd.ExecuteNonQuery()


            sqlCmd.CommandText = My.Resources.Resources.CreateTableEmployees
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableInventoryDetail
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableInventoryMaster
            sqlCmd.ExecuteNonQuery()


            sqlCmd.CommandText = My.Resources.Resources.CreateTableLocations
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableQualifications
            sqlCmd.ExecuteNonQuery()


            sqlCmd.CommandText = My.Resources.Resources.CreateTableTagAssociation
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableUserAccessLog
            sqlCmd.ExecuteNonQuery()


            sqlCmd.CommandText = My.Resources.Resources.CreateTableUsers
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableActionLog
            sqlCmd.ExecuteNonQuery()

            sqlCmd.CommandText = My.Resources.Resources.CreateTableDeletedMobily
            sqlCmd.ExecuteNonQuery()

            ' PopulateCEDB opens its own connections to the new file while sqlconnect is still
            ' open. Its result is not checked, and its per-row failures appear only on the
            ' console.
            If CopyData Then PopulateCEDB()

            Return True

        Catch ex As Exception
            MsgBox(ex.Message())
            Console.WriteLine(sqlCmd.CommandText)
        Finally
            ' Runs on both the success and the failure path, so the connection is closed before
            ' the caller touches the file again.
            sqlconnect.Close()
        End Try

    End Function

    ''' <summary>
    ''' Copies every DBTables table from the database behind this instance's DA into the mobile
    ''' file, table by table. MarkAsTransferred is False, so the source rows keep their
    ''' RowTransferred values.
    ''' </summary>
    Public Function PopulateCEDB() As Boolean

        Dim ceDA As New DataAccess(DataAccess.enumDBType.SQLCE, "Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
        Dim sSQL As String = ""
        Dim rows As DataRowCollection

        Try

            ' If GetTableRowsFromSQLServer fails it returns Nothing. InsertTableRowsToCE then
            ' fails on its For Each over Nothing, logs a warning inside its own catch, and this
            ' loop moves on to the next table.
            For Each s As String In DBTables
                rows = GetTableRowsFromSQLServer(s)
                Me.InsertTableRowsToCE(s, rows, False)
            Next

        Catch ex As Exception
            ' Catches only errors raised outside the per-table calls, because both of those calls
            ' catch their own exceptions.
            MsgBox(ex.Message)
        Finally


        End Try

    End Function

    ''' <summary>
    ''' InsertTableRowsToSqlServer pushes rows read from the mobile file into the main database
    ''' named by My.Settings.SQLConnectionString, not into this instance's DA. Users, Assets and
    ''' Employees rows are updated in place when a match exists and inserted otherwise. Every other
    ''' table is insert-only. _ID is never copied, so the main database assigns its own identity.
    ''' The RowTransferred column is always written as 1. A failed insert is written to the
    ''' console, its mobile row stays untransferred and the loop goes on. A failed update escapes
    ''' to the outer catch, which stops the remaining rows and skips the marking step.
    ''' </summary>
    Public Function InsertTableRowsToSqlServer(ByVal TableName As String, ByVal TableRows As DataRowCollection) As Boolean

        ' The mobile file is used only for the marking step after the Select block: setting
        ' RowTransferred, then putting failed rows back to 0.
        Dim ceDB As New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
        Dim c As DataColumn
        Dim sSQL As String = ""
        Dim SqlValues As String = ""

        ' Every existence check, update and insert below goes to the main database through this
        ' instance, not through Me.DA.
        Dim DB As New DBManager(My.Settings.SQLConnectionString)
        ' Collects each row whose insert raised, so its mobile copy can be set back to
        ' untransferred after the blanket update.
        Dim Failed As New List(Of DataRow)

        Try

            ' The match ignores case, so "users" and "Users" both take the Users branch. Any name
            ' outside the three listed takes Case Else.
            Select Case TableName.ToUpper

                Case "USERS"
                    For Each dr As DataRow In TableRows
                        ' If UserExists fails it returns False, so the row is sent as an insert.
                        If DB.UserExists(dr("UserID").ToString) Then
                            sSQL = "Update Users Set "
                            ' Every column except _ID is written, the key column UserID included,
                            ' and every value is sent as quoted text.
                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        sSQL = sSQL & c.ColumnName & " = 1, "
                                    Else
                                        sSQL = sSQL & c.ColumnName & " = '" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If
                                End If
                            Next
                            ' Removes the trailing ", " left by the last column. "Set A = 'x', B =
                            ' 'y', " becomes "Set A = 'x', B = 'y'".
                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            sSQL = sSQL & " Where UserID = '" & SqlText(dr("UserID").ToString) & "'"
                            DB.DA.ExecuteNonQuery(sSQL)

                        Else

                            SqlValues = ""
                            ' Example: with columns _ID, UserID, RowTransferred and Name, this
                            ' builds "Insert Into Users (UserID, RowTransferred, Name) Values
                            ' ('u1', 1, 'Ann')", with a column list and value list that stay in
                            ' the same order.
                            sSQL = "Insert Into " & TableName & " ("

                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then
                                    sSQL = sSQL & c.ColumnName & ", "
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SqlValues = SqlValues & "1, "
                                    Else
                                        SqlValues = SqlValues & "'" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If

                                End If
                            Next
                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            ' Trims the value list the same way as the column list, so the two
                            ' counts match.
                            sqlValues = Sqlvalues.Substring(0, sqlvalues.Length - 2)
                            sSQL = sSQL & ") Values (" & SqlValues & ")"

                            Try
                                DB.DA.ExecuteNonQuery(sSQL)
                            Catch ex As Exception
                                Console.WriteLine(NapexCommon.Utilities.getFullErrorMessage(ex))
                                Console.Write(sSQL)
                                Failed.Add(dr)
                            End Try

                        End If
                    Next

                Case "ASSETS"
                    For Each dr As DataRow In TableRows
                        ' dr("TagID").ToString is a String, so this calls the AssetExists overload
                        ' that matches by TagID, not the one that matches by _ID.
                        If DB.AssetExists(dr("TagID").ToString) Then
                            sSQL = "Update Assets Set "
                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        sSQL = sSQL & c.ColumnName & " = 1, "
                                    Else
                                        sSQL = sSQL & c.ColumnName & " = '" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If
                                End If
                            Next
                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            sSQL = sSQL & " Where TagID = '" & SqlText(dr("TagID").ToString) & "'"
                            ' Not wrapped in its own Try, unlike the insert below.
                            DB.DA.ExecuteNonQuery(sSQL)

                        Else
                            SqlValues = ""
                            sSQL = "Insert Into " & TableName & " ("
                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then

                                    If TableName.ToUpper = "QUALIFICATIONS" And c.ColumnName = "QualID" Then
                                        Continue For   'skip the qual ID, it's an autonumber field
                                    End If

                                    sSQL = sSQL & c.ColumnName & ", "
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SqlValues = SqlValues & "1, "
                                    Else
                                        SqlValues = SqlValues & "'" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If
                                End If
                            Next
                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            SqlValues = SqlValues.Substring(0, SqlValues.Length - 2)
                            sSQL = sSQL & ") Values (" & SqlValues & ")"

                            Try
                                DB.DA.ExecuteNonQuery(sSQL)
                            Catch ex As Exception
                                Console.WriteLine(NapexCommon.Utilities.getFullErrorMessage(ex))
                                Console.Write(sSQL)
                                Failed.Add(dr)
                            End Try

                        End If
                    Next

                Case "EMPLOYEES"
                    For Each dr As DataRow In TableRows
                        ' Employees are matched to the main database by TagID, not by _ID, because
                        ' _ID differs between the two databases.
                        If DB.EmployeeExists(dr("TagID").ToString) Then
                            sSQL = "Update Employees Set "
                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        sSQL = sSQL & c.ColumnName & " = 1, "
                                    Else
                                        sSQL = sSQL & c.ColumnName & " = '" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If
                                End If
                            Next
                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            sSQL = sSQL & " Where TagID = '" & SqlText(dr("TagID").ToString) & "'"
                            DB.DA.ExecuteNonQuery(sSQL)
                            SqlValues = ""

                        Else
                            SqlValues = ""
                            sSQL = "Insert Into " & TableName & " ("

                            For Each c In dr.Table.Columns
                                If c.ColumnName <> "_ID" Then

                                    sSQL = sSQL & c.ColumnName & ", "
                                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                        SqlValues = SqlValues & "1, "
                                    Else
                                        SqlValues = SqlValues & "'" & SqlText(dr(c.ColumnName).ToString) & "', "
                                    End If
                                End If
                            Next

                            sSQL = sSQL.Substring(0, sSQL.Length - 2)
                            SqlValues = SqlValues.Substring(0, SqlValues.Length - 2)
                            sSQL = sSQL & ") Values (" & SqlValues & ")"

                            Try
                                DB.DA.ExecuteNonQuery(sSQL)
                            Catch ex As Exception
                                Console.WriteLine(NapexCommon.Utilities.getFullErrorMessage(ex))
                                Console.Write(sSQL)
                                Failed.Add(dr)
                            End Try

                        End If
                    Next

                Case Else
                    ' Every table other than the three above is insert-only. A row that already
                    ' exists in the main database is sent again. If the main database rejects it,
                    ' the row lands in Failed and stays dirty in the mobile file.
                    For Each dr As DataRow In TableRows
                        SqlValues = ""
                        sSQL = "Insert Into " & TableName & " ("
                        For Each c In dr.Table.Columns
                            If c.ColumnName <> "_ID" Then

                                If TableName.ToUpper = "QUALIFICATIONS" And c.ColumnName = "QualID" Then
                                    Continue For   'skip the qual ID, it's an autonumber field
                                End If

                                sSQL = sSQL & c.ColumnName & ", "
                                If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                                    SqlValues = SqlValues & "1, "
                                Else
                                    SqlValues = SqlValues & "'" & SqlText(dr(c.ColumnName).ToString) & "', "
                                End If
                            End If
                        Next
                        sSQL = sSQL.Substring(0, sSQL.Length - 2)
                        SqlValues = SqlValues.Substring(0, SqlValues.Length - 2)
                        sSQL = sSQL & ") Values (" & SqlValues & ")"

                        Try
                            DB.DA.ExecuteNonQuery(sSQL)
                        Catch ex As Exception
                            Console.WriteLine(NapexCommon.Utilities.getFullErrorMessage(ex))
                            Console.Write(sSQL)
                            Failed.Add(dr)
                        End Try

                    Next

            End Select

            ' This marks every row of the mobile table, including rows not in TableRows. It is
            ' reached only when nothing escaped the Select block. A row whose insert failed is
            ' then set back to 0 by its key, the table's first column, so the next sync retries it.
            sSQL = "Update " & TableName & " Set RowTransferred = 1"
            ' Runs in the mobile file through ceDB, not in the main database.
            ceDB.DA.ExecuteNonQuery(sSQL)
            For Each dr As DataRow In Failed
                ' The key value is passed in the dictionary under @Key, matching the placeholder,
                ' instead of being joined into the text. Example: a failed row whose first column
                ' is TagID with value T9 runs "... Set RowTransferred = 0 Where TagID = @Key".
                ceDB.DA.ExecuteNonQuery("Update " & TableName & " Set RowTransferred = 0 Where " & dr.Table.Columns(0).ColumnName & " = @Key", New Dictionary(Of String, Object) From {{"@Key", dr(0)}})
            Next
            ' False comes only from the outer catch, where no marking has been done.
            Return True

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, NapexCommon.Utilities.getFullErrorMessage(ex))

        Finally
            ' Only drops the local reference. Nothing here closes the DataAccess it holds.
            DB = Nothing

        End Try

    End Function

    ''' <summary>
    ''' InsertTableRowsToCE inserts every row into the mobile file, keeping the main database's _ID
    ''' and QualID. RowTransferred is written as 1, so the copied rows do not count as dirty
    ''' until a local edit sets the flag back to 0. A failed row is only written to the console.
    ''' </summary>
    Public Function InsertTableRowsToCE(ByVal TableName As String, ByVal TableRows As DataRowCollection, ByVal MarkAsTransferred As Boolean) As Boolean

        ' All inserts in this method go to the mobile file.
        Dim ceDB As New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
        Dim c As DataColumn
        Dim sSQL As String = ""
        Dim SqlValues As String = ""
        ' Used only when MarkAsTransferred is True.
        Dim DB As New DBManager(My.Settings.SQLConnectionString)

        Try

            For Each dr As DataRow In TableRows
                SqlValues = ""
                sSQL = "Insert Into " & TableName & " ("
                ' Unlike the reverse copy, every column is written, _ID included, and every value
                ' is quoted text: Values ('7', 'T100', 1, ...).
                For Each c In dr.Table.Columns
                    sSQL = sSQL & c.ColumnName & ", "
                    If c.ColumnName.ToUpper = "ROWTRANSFERRED" Then
                        SqlValues = SqlValues & "1, "
                    Else
                        SqlValues = SqlValues & "'" & SqlText(dr(c.ColumnName).ToString) & "', "
                    End If
                Next
                sSQL = sSQL.Substring(0, sSQL.Length - 2)
                SqlValues = SqlValues.Substring(0, SqlValues.Length - 2)
                sSQL = sSQL & ") Values (" & SqlValues & ")"

                Try
                    ' Each row is inserted by itself, so one failure does not stop the rest.
                    ceDB.DA.ExecuteNonQuery(sSQL)
                Catch ex As Exception
                    Console.WriteLine(NapexCommon.Utilities.getFullErrorMessage(ex))
                    Console.Write(sSQL)
                End Try

            Next

            'now mark sql server rows as having been transferred
            If MarkAsTransferred Then
                sSQL = "Update " & TableName & " Set RowTransferred = 1"
                DB.DA.ExecuteNonQuery(sSQL)
            End If

            Return True

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, NapexCommon.Utilities.getFullErrorMessage(ex))

        Finally
            DB = Nothing
            ceDB = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Reads every row of TableName through this instance's DA, whichever database it points to.
    ''' The rows belong to the new oDS. On failure the method logs and returns Nothing.
    ''' </summary>
    Public Function GetTableRowsFromSQLServer(ByVal TableName As String) As DataRowCollection

        Dim sSQL As String = ""

        Try
            sSQL = "Select * from " & TableName
            oDS = DA.ExecuteQuery(sSQL)
            Return oDS.Tables(0).Rows
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error getting Table Rows:  " + Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' Always reads the mobile file named in My.Settings, whatever DA points to. A row counts as
    ''' dirty when RowTransferred is NULL or 0, so rows copied in by InsertTableRowsToCE with 1 are
    ''' left out.
    ''' </summary>
    Public Function GetDirtyRowsFromSQLCE(ByVal Tablename As String) As DataRowCollection

        Dim ceDA As New NapexCommon.DataAccess(NapexCommon.DataAccess.enumDBType.SQLCE, "Data Source=" & My.Settings.SQLCEFileLocation & ";")
        Dim sSQL As String = ""

        Try
            sSQL = "Select * from " & Tablename & " Where RowTransferred is null OR RowTransferred = 0"
            oDS = ceDA.ExecuteQuery(sSQL)
            Return oDS.Tables(0).Rows
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error getting Dirty Rows:  " + Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' SyncMobileToMainDB sends dirty mobile rows table by table, then offers to replay the
    ''' deletions recorded in DeletedMobily. DeletedMobily is read from the mobile file, and its
    ''' deletes are run in the main database named by My.Settings.SQLConnectionString.
    ''' </summary>
    Public Function SyncMobileToMainDB() As Boolean

        Dim cmdText As String
        ' Used to read and clear DeletedMobily in the mobile file.
        Dim ceDB As New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
        ' Used only to replay the recorded deletions in the main database.
        Dim DB As New DBManager(My.Settings.SQLConnectionString)

        Dim RecordCount As Integer
        Dim rows As DataRowCollection = Nothing
        Dim sSQL As String = ""

        Try
            If System.IO.File.Exists(My.Settings.SQLCEFileLocation) = False Then
                MsgBox("Can't find remote database:  " & My.Settings.SQLCEFileLocation)
                ' Exit Try skips the table loop, the deletions and the final message, and the
                ' function returns False.
                Exit Try
            End If

            For Each s As String In DBTables

                rows = GetDirtyRowsFromSQLCE(s)
                If rows IsNot Nothing Then
                    If rows.Count > 0 Then
                        ' Counts rows sent, not rows that succeeded. With 3 dirty assets of which
                        ' 1 insert fails, the total still grows by 3.
                        RecordCount += rows.Count
                        ' Its result is ignored. Failures show only in the log, on the console and
                        ' in the rows left dirty.
                        InsertTableRowsToSqlServer(s, rows)
                    End If
                End If

            Next

            'now delete items that were deleted offline
            Dim ds As DataSet = ceDB.DA.ExecuteQuery("Select * from DeletedMobily")

            ' Tables(0) is read only after the Nothing check, so a failed query skips the deletion
            ' step.
            If ds IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                If MsgBox("There are items that were deleted while in mobile mode.  Would you like to delete them in the main database?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    sSQL = ""
                    For Each dr As DataRow In ds.Tables(0).Rows
                        ' ItemID is used as a TagID for assets and employees, a UserID for users,
                        ' and an owner ID for the two cross-reference tables. This matches what
                        ' the Delete methods record.
                        Select Case dr("ItemTable").ToString.ToUpper
                            Case "ASSETS"
                                sSQL = "DELETE FROM ASSETS WHERE TagID = '" & SqlText(dr("ItemID").ToString) & "'"
                            Case "EMPLOYEES"
                                sSQL = "Delete from Employees Where TagID = '" & SqlText(dr("ItemID").ToString) & "'"
                            Case "USERS"
                                sSQL = "Delete from Users Where UserID = '" & SqlText(dr("ItemID").ToString) & "'"
                            Case "EMPLOYEEQUALXREF"
                                sSQL = "Delete from EmployeeQualXref Where EmployeeID = '" & SqlText(dr("ItemID").ToString) & "'"
                            Case "ASSETQUALXREF"
                                sSQL = "Delete from AssetQualXRef Where AssetID = '" & SqlText(dr("ItemID").ToString) & "'"
                        End Select

                        ' Only a result of -1 is logged.
                        If DB.DA.ExecuteNonQuery(sSQL) = -1 Then AppLogger.LogMsg(LogLevel.WARN, "Error deleting item from mobile deletions")
                    Next

                    ' The whole table is cleared only after every recorded delete has been tried.
                    ' If the user answers No, the records stay and the question comes back at the
                    ' next sync.
                    If ceDB.DA.ExecuteNonQuery("Delete from DeletedMobily") = -1 Then MsgBox("Items where not deleted from the mobile flag table.")
                Else
                    MsgBox("Items where not deleted.  You will be asked again next time.")
                End If
            End If

            ' Shown after any sync that reaches this point, even when some tables failed. The
            ' count comes from RecordCount.
            MsgBox("All data collected while working disconnected has been transferred to the main database.  " & RecordCount.ToString & " records updated.")
            Return True

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error in Sync Routine:  " + Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' The local oDS shadows the field, so this query leaves the shared field untouched. Only
    ''' assets whose Disposition is 'O' are returned. On failure the method returns Nothing, not an
    ''' empty list.
    ''' </summary>
    Public Function GetSpecificAssets(ByVal AssetType As String) As List(Of AssetRecord)

        Dim result As New List(Of AssetRecord)
        Dim oDS As DataSet

        Try
            oDS = DA.ExecuteQuery("Select * from Assets Where AssetType = '" & SqlText(AssetType) & "' AND Disposition = 'O'")

            If oDS IsNot Nothing Then
                For Each dr As DataRow In oDS.Tables(0).Rows
                    result.Add(New AssetRecord(dr))
                Next
            End If

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error loading all assets:  {0}", ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' If ExecuteQuery returns Nothing, the Tables access throws and the method logs and returns
    ''' Nothing. DeleteAssetByID's Find then fails inside its own catch.
    ''' </summary>
    Public Function GetAllAssets() As List(Of AssetRecord)

        Dim result As New List(Of AssetRecord)
        Dim oDS As DataSet

        Try
            oDS = DA.ExecuteQuery("Select * from Assets")

            For Each dr As DataRow In oDS.Tables(0).Rows
                result.Add(New AssetRecord(dr))
            Next

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error loading all assets:  {0}", ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' DeleteEmployeeById scans this list to find the TagID it records for the sync.
    ''' </summary>
    Public Function GetAllEmployees() As List(Of EmployeeRecord)

        Dim result As New List(Of EmployeeRecord)
        Dim oDS As DataSet

        Try
            oDS = DA.ExecuteQuery("Select * from Employees")

            For Each dr As DataRow In oDS.Tables(0).Rows
                result.Add(New EmployeeRecord(dr))
            Next

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error loading all employees:  {0}", ex.Message)
        End Try

    End Function

    Public Function GetAssetByTagID(TagID As String) As AssetRecord

        Dim result As AssetRecord = Nothing
        Dim cmdtext As String

        Try
            ' Reads a fixed column list instead of *, so AssetRecord gets exactly these columns.
            cmdtext = String.Format("SELECT  _ID, AssetType, TagID, SerialNumber, Disposition, LastUser, DateIn, DateOut, CurrentUser, CleaningDate, TestFireDate, Misc, CheckedOutfor, CurrentUserID, InspectionDate, Shift, CheckedOutLocation, AuthorizedBy FROM Assets WHERE     TagID = '{0}'", SqlText(TagID))
            Dim ds As DataSet = DA.ExecuteQuery(cmdtext)
            ' If several rows share the tag, the last one read wins. If none match, result stays
            ' Nothing.
            For Each dr As DataRow In ds.Tables(0).Rows
                result = New AssetRecord(dr)
            Next
            Return result
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error getting Asset by Tag ID: {0}", Utilities.getFullErrorMessage(ex))
        Finally
            ' Sets the return value again on every path, so after an exception the caller gets
            ' whatever result held: Nothing, or a record already built.
            GetAssetByTagID = result
        End Try

    End Function

    Public Function GetEmployeeByTagID(TagID As String) As EmployeeRecord

        Dim result As EmployeeRecord = Nothing

        Try
            ' Same last-row-wins rule as GetAssetByTagID, but it reads * into the shared oDS
            ' field.
            Dim sSQL As String = "Select * from Employees Where TagID = '" & SqlText(TagID) & "'"
            oDS = DA.ExecuteQuery(sSQL)
            For Each dr As DataRow In oDS.Tables(0).Rows()
                result = New EmployeeRecord(dr)
            Next
            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error getting Employee by Tag ID:  {0}", Utilities.getFullErrorMessage(ex))
        Finally
            GetEmployeeByTagID = result
        End Try

    End Function

    Public Function GetAllAssetTypes() As List(Of String)

        Dim result As New List(Of String)
        Dim oDS As DataSet

        Try
            oDS = DA.ExecuteQuery("Select * from AssetTypes")

            For Each dr As DataRow In oDS.Tables(0).Rows
                ' Returns only the AssetDescription text of each type, in the order the database
                ' returns it.
                result.Add(dr("AssetDescription").ToString)
            Next

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting all asset types:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' Matches by the numeric _ID, joined without quotes. It is False both when nothing matches and
    ''' when the query fails. SaveAssetQualifications relies on it.
    ''' </summary>
    Public Function AssetExists(ByVal AssetID As Integer) As Boolean

        Dim sSQL As String

        Try
            sSQL = "Select * from Assets Where _ID = " & AssetID
            oDS = DA.ExecuteQuery(sSQL)

            If oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error finding out if AssetID exists")
        End Try

    End Function

    ''' <summary>
    ''' Matches by TagID. InsertAssRec uses it to refuse duplicate tags, and the sync uses it to
    ''' choose update over insert.
    ''' </summary>
    Public Function AssetExists(ByVal Tagid As String) As Boolean

        Dim sSQL As String

        Try
            sSQL = "Select * from Assets where tagid = '" & SqlText(Tagid) & "'"
            oDS = DA.ExecuteQuery(sSQL)

            If oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error finding out if tag ID exists")
        End Try

    End Function

    ''' <summary>
    ''' Matches by TagID. A failed query gives False, which makes the sync insert the row.
    ''' </summary>
    Public Function EmployeeExists(TagID As String) As Boolean

        Dim sSQL As String

        Try
            sSQL = "Select * from Employees where tagid = '" & SqlText(TagID) & "'"
            oDS = DA.ExecuteQuery(sSQL)

            If oDS.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error finding out if Employee exists")
        End Try

    End Function

    Public Function InsertInventoryMaster(ByVal InvID As String, ByVal CreatedBy As String) As Boolean

        Dim cmdtext As String = ""

        Try
            ' InventoryDate is written as Now.ToString in the current culture's format. The result
            ' is True only when exactly one row was inserted.
            cmdtext = "Insert Into InventoryMaster (InventoryID, InventoryDate, InventoriedBy) VALUES ('" & SqlText(InvID) & "', '" & Now.ToString & "', '" & SqlText(CreatedBy) & "')"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error inserting Inventory Master:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function InsertInventoryDetail(ByVal TagID As String, ByVal InventoryID As String) As Boolean

        Dim cmdtext As String = ""

        Try
            cmdtext = "Insert Into InventoryDetail (TagID, InventoryID) Values ('" & SqlText(TagID) & "', '" & SqlText(InventoryID) & "')"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error inserting Inventory Detail:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function InsertEmployee(ByVal EmployeeRec As EmployeeRecord) As Boolean

        Dim supervisor As Integer = 0
        Try

            ' The Boolean becomes the integer 0 or 1, written without quotes.
            If EmployeeRec.Supervisor = True Then supervisor = 1

            Dim cmdText As String = "INSERT INTO Employees ( LastName, FirstName, TagID, EmployeeID, Shift, FireArmsInstructor, Supervisor, HandGunSerialNumber ) VALUES ( {0}, {1}, {2}, {3}, {4}, {5}, {6}, {7} )"
            ' LastName and FirstName pass AllowNulls False, so a Nothing name becomes NULL; the
            ' other fields become ''. Long text is cut to the given length: a 60-character
            ' LastName keeps its first 50.
            Dim q As String = String.Format(cmdtext, StringToInsertValue(EmployeeRec.LastName, 50, False), StringToInsertValue(EmployeeRec.FirstName, 50, False), StringToInsertValue(EmployeeRec.TagID, 16, True), StringToInsertValue(EmployeeRec.EmployeeId, 50, True), StringToInsertValue(EmployeeRec.Shift, 50, True), StringToInsertValue(EmployeeRec.FirearmsInstructor, 5, True), supervisor, StringToInsertValue(EmployeeRec.HandGunSerialNumber, 50, True))
            Return (DA.ExecuteNonQuery(q) = 1)

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.InsertEmployee: {0}", ex.Message)
            Return False
        End Try

    End Function

    Public Function InsertAssRec(ByVal AssRec As AssetRecord, ByRef Reason As String) As Boolean

        Dim sqlcmd As String

        'An asset being inserted should always be an In asset
        'Assets created while checking in to be checked out should be handled separately.

        Try

            ' If AssetExists fails it returns False, and the insert still runs.
            If AssetExists(AssRec.TagID) Then
                Reason = "Tag " & AssRec.TagID & " already exists"
                Return False
            End If

            ' Disposition is always 'I' here. Dates go through DateToInsertValue's fixed format,
            ' Misc is cut to 100 characters and TagID to 16.
            sqlcmd = String.Format("Insert into Assets (AssetType, TagID, SerialNumber, Disposition, DateIn, CleaningDate, TestFireDate, Misc, CheckedOutFor, InspectionDate, Shift, CheckedOutLocation) Values  ({0}, {1}, {2}, 'I', {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10} )", _
                                  StringToInsertValue(AssRec.Type, 50, True), StringToInsertValue(AssRec.TagID, 16, True), StringToInsertValue(AssRec.SerialNumber, 50, True), _
                                  DateToInsertValue(AssRec.DateCheckedIn), DateToInsertValue(AssRec.CleaningDate), DateToInsertValue(AssRec.TestFireDate), _
                                  StringToInsertValue(AssRec.Misc, 100, True), StringToInsertValue(AssRec.CheckedOutFor, 50, True), DateToInsertValue(AssRec.InspectionDate), _
                                  StringToInsertValue(AssRec.Shift, 50, True), StringToInsertValue(AssRec.CheckedOutLocation, 50, True))

            If DA.ExecuteNonQuery(sqlcmd) = 1 Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ' Reason is set on the error path too, and the function then returns False by default.
            Reason = "Error inserting asset record:  " & NapexCommon.Utilities.getFullErrorMessage(ex)
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error inserting asset record:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function UserExists(ByVal UserID As String) As Boolean

        Dim sSQL As String = ""

        Try
            sSQL = "Select * from Users Where UserID = '" & SqlText(UserID) & "'"
            oDS = DA.ExecuteQuery(sSQL)
            ' If oDS is Nothing, neither branch runs and the function falls through to False.
            If oDS IsNot Nothing Then
                If oDS.Tables(0).Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error checking if user exists:  " + Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function UpdateEmployeeBadge(ByVal OldTID As String, ByVal NewTID As String) As Boolean

        Dim ReturnVal As Integer = 0
        Dim cmdText As String

        Try
            ' Changes every row carrying the old tag. The result is True when at least one row
            ' changed: two employees sharing the tag are both updated.
            cmdText = "Update Employees Set TagID = '" & SqlText(NewTID) & "' Where TagID = '" & SqlText(OldTID) & "'"

            ReturnVal = DA.ExecuteNonQuery(cmdText)
            If ReturnVal >= 1 Then
                Return True
            Else
                Return False
            End If

        Catch x As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.UpdateEmployee: {0}", x.Message)
        End Try

    End Function

    Public Function UpdateEmployee(ByVal EmployeeRec As EmployeeRecord) As Boolean

        Dim ReturnVal As Integer = 0
        Dim supervisor As Integer = 0
        Dim result As Integer = 0
        Dim SSql As String = ""

        Try

            If EmployeeRec.Supervisor = True Then supervisor = 1

            Dim cmdText As String = "UPDATE Employees SET LastName = {1}, FirstName = {2}, TagID = {3}, EmployeeID = {4}, HandGunSerialNumber = {5}, Shift = {6}, FireArmsInstructor = {7}, Supervisor = {8}  WHERE _Id = {0}"
            ' DB_ID goes through StringToInsertValue, so the key is quoted: WHERE _Id = '12'. Its
            ' placeholder is {0}, while the SET values use {1} to {8}.
            Dim q As String = String.Format(cmdtext, StringToInsertValue(EmployeeRec.DB_ID, 20, False), StringToInsertValue(EmployeeRec.LastName, 50, False), StringToInsertValue(EmployeeRec.FirstName, 50, False), StringToInsertValue(EmployeeRec.TagID, 16, True), StringToInsertValue(EmployeeRec.EmployeeId, 50, True), StringToInsertValue(EmployeeRec.HandGunSerialNumber, 50, True), StringToInsertValue(EmployeeRec.Shift, 50, True), StringToInsertValue(EmployeeRec.FirearmsInstructor, 5, True), supervisor)
            result = DA.ExecuteNonQuery(q)

            If result > 0 Then
                ' Runs only when the main update matched a row. It flags the row as dirty so the
                ' next sync sends it, and the result depends on this second statement.
                SSql = "Update Employees Set RowTransferred = 0 Where _ID = " & EmployeeRec.DB_ID
                Return (DA.ExecuteNonQuery(SSql) > 0)
            End If


        Catch x As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.UpdateEmployee: {0}", x.Message)
        End Try

        Return False

    End Function

    Public Function UpdateAsset(ByVal AssRec As AssetRecord) As Boolean

        Dim ReturnVal As Integer = 0
        Dim result As Integer = 0
        Dim SSql As String = ""
        ' Any date not later than this base is treated as unset and left out of the update. A
        ' DateCheckedIn of DateTime.MinValue, for example, leaves DateIn as it is.
        Dim baseDate As DateTime = "01/01/1950"

        Try

            Dim cmdText As String = "UPDATE Assets SET "

            ' Each clause keeps its fixed placeholder number even when earlier clauses are
            ' skipped, and String.Format ignores unused arguments. With only Type and TagID set,
            ' the text is "UPDATE Assets SET AssetType = '{0}', TagID = '{1}', CurrentUserID =
            ' {12} Where _ID = {17}".
            If AssRec.Type IsNot Nothing AndAlso AssRec.Type <> "" Then cmdText &= "AssetType = '{0}', "
            If AssRec.TagID IsNot Nothing AndAlso AssRec.TagID <> "" Then cmdText &= "TagID = '{1}', "
            If AssRec.SerialNumber IsNot Nothing AndAlso AssRec.SerialNumber <> "" Then cmdText &= "SerialNumber = '{2}', "
            If AssRec.Disposition IsNot Nothing AndAlso AssRec.Disposition <> "" Then cmdText &= "Disposition = '{3}', "
            If AssRec.LastUser IsNot Nothing AndAlso AssRec.LastUser.LastName <> "" Then cmdText &= "LastUser = '{4}', "
            If IsDate(AssRec.DateCheckedIn) AndAlso AssRec.DateCheckedIn > baseDate Then cmdText &= "DateIn = '{5}', "
            If IsDate(AssRec.DateCHeckedOut) AndAlso AssRec.DateCHeckedOut > basedate Then cmdText &= "DateOut = '{6}', "
            If AssRec.CurrentUser IsNot Nothing AndAlso AssRec.CurrentUser.FullName <> "" Then cmdText &= "CurrentUser = '{7}', "
            If IsDate(AssRec.CleaningDate) AndAlso AssRec.CleaningDate > basedate Then cmdText &= "CleaningDate = '{8}', "
            If IsDate(AssRec.TestFireDate) AndAlso AssRec.TestFireDate > basedate Then cmdText &= "TestFireDate = '{9}', "
            ' In Visual Basic, Nothing <> "" is False, so a Nothing Misc is skipped like an empty
            ' one. The same holds for CheckedOutFor, Shift, CheckedOutLocation and AuthorizedBy.
            If AssRec.Misc <> "" Then cmdText &= "Misc = '{10}', "
            If AssRec.CheckedOutFor <> "" Then cmdText &= "CheckedOutFor = '{11}', "
            ' CurrentUserID is always written, unquoted, so a record whose value was never set
            ' still overwrites the stored one.
            cmdText &= "CurrentUserID = {12}, "
            If IsDate(AssRec.InspectionDate) AndAlso AssRec.InspectionDate > basedate Then cmdText &= "InspectionDate = '{13}', "
            If AssRec.Shift <> "" Then cmdText &= "Shift = '{14}', "
            If AssRec.CheckedOutLocation <> "" Then cmdText &= "CheckedOutLocation = '{15}', "
            ' The only clause with no trailing comma. When it is present it ends the list and the
            ' trim below does nothing. Otherwise the trim removes the ", " left by the last
            ' clause.
            If AssRec.AuthorizedBy <> "" Then cmdText &= "AuthorizedBy = '{16}'"
            If cmdText.EndsWith(", ") Then cmdText = cmdText.Substring(0, cmdText.Length - 2)
            cmdText &= " Where _ID = {17}"


            ' SerialNumber and Disposition are dereferenced here whether or not they were used
            ' above. If either is Nothing, the call lands in the catch and the function returns
            ' False. A LastUser or CurrentUser of Nothing gives an empty name. Dates go in through
            ' ToString, in the current culture's format.
            Dim q As String = String.Format(cmdtext, SqlText(AssRec.Type), SqlText(AssRec.TagID), SqlText(AssRec.SerialNumber.Trim), SqlText(AssRec.Disposition.Trim), SqlText(AssRec.LastUser?.FullName), AssRec.DateCheckedIn.ToString, AssRec.DateCHeckedOut.ToString, SqlText(AssRec.CurrentUser?.FullName), AssRec.CleaningDate, AssRec.TestFireDate, SqlText(AssRec.Misc), SqlText(AssRec.CheckedOutFor), AssRec.CurrentUserID, AssRec.InspectionDate, SqlText(AssRec.Shift), SqlText(AssRec.CheckedOutLocation), SqlText(AssRec.AuthorizedBy), AssRec.AssetID)

            result = DA.ExecuteNonQuery(q)

            ' Exactly one updated row is required. The dirty flag is then set so the next sync
            ' sends the asset to the main database.
            If result = 1 Then
                SSql = "Update Assets Set RowTransferred = 0 Where _ID = " & AssRec.AssetID
                Return (DA.ExecuteNonQuery(SSql) = 1)
            Else
                Return False
            End If


        Catch x As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error updating asset:  " + Utilities.getFullErrorMessage(x))
        End Try

    End Function

    Public Function GetAssetByName(ByVal assname As String) As AssetType

        Dim rec As Asset = Nothing
        Dim sSQL As String = ""

        Try
            ' Builds an AssetType from the first row whose description matches. It returns Nothing
            ' when no row matches or the query fails.
            sSQL = "Select * from AssetTypes Where AssetDescription = '" & SqlText(assname) & "'"
            oDS = DA.ExecuteQuery(sSQL)
            For Each dr As DataRow In oDS.Tables(0).Rows
                Return New AssetType(dr)
            Next
        Catch x As Exception
            AppLogger.LogMsgUncond(LogLevel.ERR, "Error updating asset:  " + Utilities.getFullErrorMessage(x))
        End Try

    End Function

    Public Function GetAllAppUsers() As List(Of User)

        Dim rec As User = Nothing
        Dim Result As New List(Of User)

        Try
            ' Returns one User per Users row, or Nothing after a failed query.
            oDS = DA.ExecuteQuery("Select * from Users")
            For Each dr As DataRow In oDS.Tables(0).Rows
                Result.Add(New User(dr))
            Next

            Return Result
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting all app users:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetAllHandGunSerialNumbers() As List(Of String)

        Dim cmdText As String
        Dim result As New List(Of String)

        Try
            ' Distinct returns each serial number once, even when several HandGun assets share it.
            cmdText = "Select Distinct SerialNumber From Assets Where AssetType = 'HandGun'"
            oDS = DA.ExecuteQuery(cmdText)
            For Each r As DataRow In oDS.Tables(0).Rows
                result.Add(r("SerialNumber").ToString)
            Next

            Return result
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting all handgun serialnumbers:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function AddToDeletedMobilyTable(ByVal TableName As String, ByVal ItemID As String) As Boolean

        Dim cmdtext As String = ""

        Try
            ' Writes to the database behind this instance's DA. SyncMobileToMainDB later reads
            ' this table from the mobile file and replays each entry by ItemTable and ItemID.
            cmdText = "Insert Into DeletedMobily (ItemTable, ItemID, TimeStamp) Values ('" & SqlText(TableName) & "', '" & SqlText(ItemID) & "', '" & Now.ToString & "')"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error inserting item to deletemobily table:  " + Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function DeleteUserByID(ByVal UserID As String) As Boolean

        Try
            'delete user
            If DA.ExecuteNonQuery("Delete from Users Where UserID = '" & SqlText(UserID) & "'") = 1 Then
                ' The deletion is recorded only when exactly one user row was removed. False comes
                ' back when no row matched, when the recording failed, or after an error.
                If AddToDeletedMobilyTable("Users", UserID) Then Return True
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error Deleting User by User ID:  {0} ", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' EmployeeeId is the employee's _ID (DB_ID). Qualification links are removed before the
    ''' employee row. The deletions are recorded as the sync replays them: the links by this ID,
    ''' the employee by its TagID. It returns True only when the row was removed and recorded.
    ''' </summary>
    Public Function DeleteEmployeeById(ByVal EmployeeeId As String) As Boolean

        Dim SSql As String
        Dim TagID As String = ""

        Try
            ' Every employee is scanned, and the last one whose DB_ID text matches gives the
            ' TagID. If none matches, TagID stays "".
            For Each Emp As EmployeeRecord In GetAllEmployees()
                If Emp.DB_ID.ToString = EmployeeeId Then TagID = Emp.TagID
            Next

            'remove associated qualifications
            DA.ExecuteNonQuery("Delete from EmployeeQualXRef Where EmployeeID = '" & SqlText(EmployeeeId) & "'")
            AddToDeletedMobilyTable("EmployeeQualXRef", EmployeeeId)

            'remove employee record
            SSql = String.Format("DELETE FROM Employees WHERE _ID = '{0}'", SqlText(EmployeeeId))

            If DA.ExecuteNonQuery(SSql) = 1 Then
                If AddToDeletedMobilyTable("Employees", TagID) Then Return True
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.DeleteEmployeeById: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    ''' <summary>
    ''' Qualification links go first. The AssetQualXRef deletion is recorded even when no links
    ''' existed. The asset itself is recorded by its TagID, which the replay in SyncMobileToMainDB
    ''' matches. It returns True only when exactly one asset row was removed and recorded.
    ''' </summary>
    Public Function DeleteAssetByID(ByVal AssetID As Integer) As Boolean

        Try
            ' The record is fetched before the delete, because its TagID is gone afterwards. If no
            ' asset has this ID, AssRec is Nothing, the delete below removes 0 rows, and AssRec is
            ' never read.
            Dim AssRec As AssetRecord = GetAllAssets().Find(Function(a) a.AssetID = AssetID)
            'remove associated qualifications
            DA.ExecuteNonQuery("Delete from AssetQualXRef where assetid = " & AssetID)
            ' The integer ID is converted to the String parameter.
            AddToDeletedMobilyTable("AssetQualXRef", AssetID)

            'remove asset record
            If DA.ExecuteNonQuery("Delete from Assets Where _ID = " & AssetID) = 1 Then
                If AddToDeletedMobilyTable("Assets", AssRec.TagID) Then Return True
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.DeleteAssetById: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function InsertAssetType(ByVal AssetType As String, ByVal UseDates As Integer) As Boolean

        Dim cmdtext As String = ""

        Try
            ' UseDates is written as an unquoted integer.
            cmdtext = "Insert Into AssetTypes (AssetDescription, UseDates) Values ('" & SqlText(AssetType) & "', " & UseDates.ToString & ")"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Globals: Exception in DBManager.Insert AssetType: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetLastEmployeeIDAdded() As Integer

        Try
            ' On an empty table Max returns NULL. CInt then fails on DBNull, the error is logged,
            ' and the function returns 0.
            Return CInt(DA.executeScalar("Select Max(_ID) from Employees"))
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting last employee ID:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetLastAssetIDAdded() As Integer

        Try
            ' Same as GetLastEmployeeIDAdded. An empty Assets table or a failed query gives 0.
            GetLastAssetIDAdded = CInt(DA.executeScalar("Select Max(_ID) from Assets"))
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting last Asset ID:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetAllAssetsForEmployee(ByVal Emprec As EmployeeRecord) As List(Of AssetRecord)

        Dim result As New List(Of AssetRecord)

        Try
            ' Assets are linked to the employee through CurrentUserID = the employee's DB_ID.
            oDS = DA.ExecuteQuery("Select * from assets where CurrentUserID = " & Emprec.DB_ID)

            For Each r As DataRow In oDS.Tables(0).Rows
                result.Add(New AssetRecord(r))
            Next

            Return result
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting all assets for employee:  {0}", Utilities.getFullErrorMessage(ex))
        Finally
            ' After an error the caller still gets the list, holding any rows added before the
            ' failure.
            GetAllAssetsForEmployee = result
        End Try

    End Function

    Public Function GetAllEmployeeQualifications(ByVal employeeID As Integer) As List(Of UserQualification)

        Dim result As List(Of UserQualification)
        Dim sSQL As String = ""
        Dim ems As New List(Of UserQualification)

        Try
            ' The inner join drops links whose QualID has no row in Qualifications.
            sSQL = "SELECT EmployeeQualXREF.QualID, EmployeeQualXREF.DateQualified, EmployeeQualXREF.ExpirationDate, EmployeeQualXREF.SerialNumber, Qualifications.QualDescription, EmployeeQualXREF.EmployeeID FROM EmployeeQualXREF INNER JOIN Qualifications ON EmployeeQualXREF.QualID = Qualifications.QualID WHERE(EmployeeQualXREF.EmployeeID = " & employeeID & ")"
            oDS = DA.ExecuteQuery(sSQL)
            For Each r As DataRow In oDS.Tables(0).Rows
                ems.Add(New UserQualification(r))

            Next

            ' result is set only after every row is read. A failed query therefore returns
            ' Nothing, which EmployeeQualifiedForAsset treats as "not loaded".
            result = ems

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting employee qualifications:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

        Return result

    End Function

    Public Function GetAllQualificationDefinitions() As List(Of QualificationDefinition)

        Dim result As New List(Of QualificationDefinition)

        Try
            oDS = DA.ExecuteQuery("Select * from Qualifications")

            For Each dr As DataRow In oDS.Tables(0).Rows
                result.Add(New QualificationDefinition(dr))
            Next

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting list of qualifications:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function SaveAssetQualifications(ByVal AssetID As Integer, ByVal Qual As AssetQualification) As Boolean

        Dim cmdtext As String = ""

        Try
            ' Checks the asset by its _ID first. The QualID is then written as quoted text.
            If Not AssetExists(AssetID) Then Return False

            cmdtext = "Insert Into AssetQualXRef (AssetID, QualID) Values (" & AssetID & ", '" & SqlText(Qual.QualID) & "')"
            If DA.ExecuteNonQuery(cmdtext) <> 1 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error saving qualifications for asset:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function SaveAssetQualifications(ByVal AssetID As Integer, ByVal QualList As List(Of AssetQualification)) As Boolean

        Dim r As Boolean = True

        Try
            ' Every entry is tried even after a failure. With 3 entries of which the second fails,
            ' all three are attempted and False is returned.
            For Each AssQ As AssetQualification In QualList
                If Not SaveAssetQualifications(AssetID, AssQ) Then r = False
            Next
            Return r
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error saving qualifications for asset:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function EmployeeQualificationExists(ByVal QualID As Object, ByVal UserID As Object) As Boolean

        Dim sSQL As String = ""

        Try
            ' Both Objects are joined into the text without quotes.
            sSQL = "Select * from EmployeeQualXRef where qualID = " & QualID & " AND EmployeeID = " & UserID
            oDS = DA.ExecuteQuery(sSQL)
            If oDS.Tables(0).Rows.Count > 0 Then Return True
            Return False
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error in UserQualificationExists:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function SaveEmployeeQualifications(ByVal EmpRec As EmployeeRecord, ByVal QualList As List(Of UserQualification)) As Boolean

        Dim r As Boolean = True

        Try
            For Each Q As UserQualification In QualList
                ' Dates become short date strings and are converted back to DateTime for the
                ' parameters, so the time of day is dropped.
                If SaveEmployeeQualification(EmpRec.DB_ID, Q.QualID, Q.DateQualified.ToShortDateString, Q.ExpirationDate.ToShortDateString, Q.SerialNumber) = False Then r = False
            Next
            Return r
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error Saving Employee Qualifications:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function SaveEmployeeQualification(ByVal EmpID As Integer, ByVal QualID As Integer, ByVal DateQualified As DateTime, ByVal ExpirationDate As DateTime, ByVal SerialNumber As String) As Boolean

        Dim cmdtext As String = ""

        Try
            ' Updates the link when one exists for this employee and qualification, and inserts it
            ' otherwise. If the check fails it returns False, so an insert is tried.
            If EmployeeQualificationExists(QualID, EmpID) Then
                cmdtext = "Update EmployeeQualXRef SET DateQualified = '" & DateQualified & "', ExpirationDate = '" & ExpirationDate & "', SerialNumber = '" & SqlText(SerialNumber) & "' WHERE EmployeeID = " & EmpID.ToString & " AND QualID = " & QualID.ToString
            Else
                ' The dates are joined in through implicit string conversion, in the current
                ' culture's format.
                cmdtext = "Insert Into EmployeeQualXRef(EmployeeID, QualID, DateQualified, ExpirationDate, SerialNumber) Values (" & EmpID & ", " & QualID & ", '" & DateQualified & "', '" & ExpirationDate & "', '" & SqlText(SerialNumber) & "')"
            End If

            Return (DA.ExecuteNonQuery(cmdtext) = 1)

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error saving employee Qualification:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function RemoveEmployeeQualification(ByVal uQual As UserQualification) As Boolean

        ' The text is built before the Try, so a Nothing uQual throws to the caller instead of
        ' being logged.
        Dim cmdtext As String = "Delete from EmployeeQualXRef where QualID = " & uQual.QualID & " AND EmployeeID = " & uQual.UserID

        Try
            Return DA.ExecuteNonQuery(cmdtext) = 1
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error removing employee qualification:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function SaveQualificationDefinition(ByVal QualDef As QualificationDefinition) As Boolean

        Dim cmdText As String = ""

        Try
            ' Only the description is written, and QualID comes from the database.
            cmdText = "Insert Into Qualifications (QualDescription) Values ('" & SqlText(QualDef.Description) & "')"
            Return DA.ExecuteNonQuery(cmdText) = 1
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error saving qualification definition:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function RemoveQualificationDefinition(ByVal QualDef As QualificationDefinition) As Boolean

        ' Built before the Try as well, so a Nothing QualDef reaches the caller.
        Dim cmdText As String = "Delete from Qualifications Where QualID = " & QualDef.QualID

        Try
            Return DA.ExecuteNonQuery(cmdText) = 1
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error deleting qualification definition:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetAssetQualifications(ByVal AssetID As Integer) As List(Of AssetQualification)

        Dim result As New List(Of AssetQualification)

        Try
            ' Returns one AssetQualification per link row of this asset. A failed query gives
            ' Nothing.
            oDS = DA.ExecuteQuery("Select * from AssetQualXRef Where AssetID = " & AssetID.ToString)

            For Each dr As DataRow In oDS.Tables(0).Rows
                result.Add(New AssetQualification(dr))
            Next

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting asset qualifications:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function EmployeeQualifiedForAsset(ByVal EmpRec As EmployeeRecord, ByVal AssRec As AssetRecord, ByRef Reason As String) As Boolean

        Try
            ' Any type containing "radio" in any case, such as "Portable Radio", is approved
            ' before any qualification is loaded.
            If AssRec.Type.ToUpper.Contains("RADIO") Then 'just always return true for Radios
                Return True
            End If

            ' Qualifications are loaded only when missing and are stored back on the passed
            ' records, so later calls with the same objects skip the queries.
            If EmpRec.Qualifications Is Nothing Then EmpRec.Qualifications = GetAllEmployeeQualifications(EmpRec.DB_ID)
            If AssRec.Qualifications Is Nothing Then AssRec.Qualifications = GetAssetQualifications(AssRec.AssetID)

            If AssRec.Qualifications IsNot Nothing AndAlso AssRec.Qualifications.Count = 0 Then Return True

            ' If the asset list is still Nothing after a failed load, Count throws. The catch logs
            ' it, the function returns False and Reason is left unchanged.
            If AssRec.Qualifications.Count > 0 Then
                If EmpRec.Qualifications Is Nothing Then
                    Reason = "Employee has no qualifications"
                    Return False
                End If
                If EmpRec.Qualifications.Count = 0 Then
                    Reason = "Employee has no qualifications"
                    Return False
                End If
            End If
            ' An instructor qualification decides the result for any asset before specific
            ' matching. If it is unexpired the answer is True; if it has expired the answer is
            ' False, even when a matching qualification is still valid.
            For Each UserQ As UserQualification In EmpRec.Qualifications 'make sure instructor qualification is not expired
                If UserQ.QualDescription.ToUpper = "FIREARMS INSTRUCTOR" Then
                    If UserQ.ExpirationDate >= Now Then
                        Return True
                    Else
                        Reason = "Fireams Instructor qualification is expired"
                        Return False
                    End If
                End If
            Next

            ' The first matching qualification decides. One expiring in 10 days gives True with
            ' the caution Reason, since that is under 35 days. One expiring in 60 days gives True
            ' and leaves Reason untouched. One already past gives False with its expiry date.
            For Each AssetQ As AssetQualification In AssRec.Qualifications
                For Each UserQ As UserQualification In EmpRec.Qualifications
                    If UserQ.QualID = AssetQ.QualID Then
                        If UserQ.ExpirationDate > Now() Then
                            If UserQ.ExpirationDate < Now.AddDays(35) Then 'warn if employee's qualification expires within a certain amount of time
                                Reason = "Caution:  Officer is within 5 week grace period for task certification.  Notify Supervisor and Training."
                            End If
                            Return True
                        Else
                            Reason = "Qualification expired on " & UserQ.ExpirationDate.ToShortDateString
                            Return False
                        End If
                    End If
                Next
            Next
            ' This point is reached when the employee holds none of the asset's qualifications.
            Reason = "Employee does not hold a qualification required for this asset"
            Return False
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error checking if if employee is qualified for asset:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function DeleteAssetType(ByVal AssType As String) As Boolean

        Try
            ' True only when exactly one type with this description was deleted.
            Return (DA.ExecuteNonQuery("Delete from AssetTypes where AssetDescription = '" & SqlText(AssType) & "'") = 1)
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.ERR, "Exception in DBManager.DeleteAssettype: {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function CreateConnectionString(ByVal ServerName As String, ByVal DB As String, ByVal UID As String, ByVal PW As String) As String

        ' Values are placed in as given, with no escaping. Example: server S and database D give
        ' "Data Source=S;Initial Catalog=D;Persist Security Info=True;User ID=...;Password=...".
        CreateConnectionString = "Data Source=" & ServerName & ";Initial Catalog=" & DB & ";Persist Security Info=True;User ID=" & UID & ";Password=" & PW

    End Function

    Public Function DateToInsertValue(ByVal DateVal As DateTime, Optional ByVal DateFmt As String = "MM/dd/yyy HH:mm:ss") As String

        ' Formats with the given pattern, which defaults to 24-hour time, and wraps the result in
        ' single quotes, ready to place in SQL text.
        Return "'" & DateVal.ToString(DateFmt) & "'"

    End Function

    ''' <summary>
    ''' Cuts first, then escapes, so the stored value fits MaxLength. With MaxLength 3, "O'Neil"
    ''' becomes "O'N" and then "'O''N'". For Nothing, AllowNulls True gives '' and False gives NULL.
    ''' </summary>
    Public Function StringToInsertValue(ByVal StrVal As String, ByVal MaxLength As Integer, ByVal AllowNulls As Boolean) As String

        Dim SqlVal As String = "''"


        Try
            If StrVal IsNot Nothing Then
                If StrVal.Length > MaxLength Then
                    StrVal = StrVal.Substring(0, MaxLength)
                End If
                SqlVal = "'" & SqlText(StrVal) & "'"
            Else
                If AllowNulls = True Then
                    SqlVal = "''"
                Else
                    SqlVal = "NULL"
                End If

            End If

            Return SqlVal
        Catch ex As Exception
            ' Rethrows the original exception with its stack trace.
            Throw
        End Try

    End Function

    Private Shared Function SqlText(ByVal Value As String) As String

        ' Nothing becomes "", and each single quote is doubled: "O'Neil" gives "O''Neil". Every
        ' quoted value built in this class passes through here.
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")

    End Function

    Public Function GetAllLocations() As List(Of String)

        Dim sSQL As String = "Select * from Locations"
        Dim result As New List(Of String)

        Try
            oDS = DA.ExecuteQuery(sSQL)

            If oDS.Tables(0).Rows IsNot Nothing Then
                For Each r As DataRow In oDS.Tables(0).Rows
                    ' Returns the LocationName text of each row. A failed query returns Nothing.
                    result.Add(r("LocationName").ToString)
                Next
            End If

            Return result

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting all locations:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function InsertLocation(ByVal Loc As String) As Boolean

        Dim cmdtext As String = ""


        Try
            cmdtext = "Insert Into Locations (Locationname) Values ('" & SqlText(Loc) & "')"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error Inserting location:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function RemoveLocation(ByVal Loc As String) As Boolean

        Try
            ' True when at least one row was removed, so duplicate names are all deleted in one
            ' call.
            Return (DA.ExecuteNonQuery("Delete from Locations Where LocationName = '" & SqlText(Loc) & "'") > 0)
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error Removing location:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function GetOverDueCheckOuts() As List(Of AssetRecord)

        Dim SQLCMD As String = ""
        Dim result As New List(Of AssetRecord)

        Try
            ' DateOut is text in the current culture's format, so it is compared after AssetRecord
            ' has read it.
            SQLCMD = "Select * from Assets Where DateOut <> '' AND Disposition = 'O'"
            oDS = DA.ExecuteQuery(SQLCMD)
            For Each dr As DataRow In oDS.Tables(0).Rows
                Dim AssRec As New AssetRecord(dr)
                ' A checkout counts as overdue when its date falls before today's midnight. An
                ' asset taken out yesterday is included; one taken out earlier today is not.
                If AssRec.DateCHeckedOut < Today Then result.Add(AssRec)
            Next
            Return result
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.WARN, "Error getting overdue check outs:  {0}", Utilities.getFullErrorMessage(ex))
        End Try

    End Function

    Public Function InsertActionLog(ByVal UserID As String, ByVal AssetID As String, ByVal Action As String) As Boolean

        Dim cmdtext As String = ""

        Try
            ' TimeStamp is Now in the current culture's format. The result is True only when
            ' exactly one row was written.
            cmdtext = "Insert Into ActionLog (TimeStamp, UserID, AssetID, Action) Values ('" & Now.ToString & "', '" & SqlText(UserID) & "', '" & SqlText(AssetID) & "', '" & SqlText(Action) & "')"
            Return (DA.ExecuteNonQuery(cmdtext) = 1)

        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.WARN, "Error inserting Action Log:  " & Utilities.getFullErrorMessage(ex))
        End Try

    End Function

End Class
