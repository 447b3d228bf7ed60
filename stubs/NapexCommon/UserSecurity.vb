' Stand-in for NapexCommon.UserSecurity, the maker's log-in check (written from its callers in
' Armory): users live in the Users table of the main database (or of the mobile file when working
' disconnected) and are checked for real, by user ID (case-blind) and the SHA-256 hash of the
' password. A new user's password is expired until its first change; a changed one does not expire.

Public Class UserSecurity

    Private ReadOnly mDA As DataAccess
    Private ReadOnly mCompact As Boolean
    Private mStatus As String = ""

    ''' <summary>The user let in by Login (also set when the password was right but expired).</summary>
    Public Property CurrentUser As User

    Public Sub New(ByVal ConnectionString As String, ByVal DBType As DataAccess.enumDBType)
        mDA = New DataAccess(DBType, ConnectionString)
        mCompact = (DBType = DataAccess.enumDBType.SQLCE OrElse DBType = DataAccess.enumDBType.SqlServerCe)
    End Sub

    ''' <summary>Why the last Login, SaveUser or UpdateUser failed ("" after a clean log-in).</summary>
    Public ReadOnly Property Status As String
        Get
            Return mStatus
        End Get
    End Property

    ''' <summary>Rows in the Users table (throws where the database cannot be read).</summary>
    Public ReadOnly Property UserCount As Integer
        Get
            Return CInt(mDA.executeScalar("SELECT COUNT(*) FROM Users"))
        End Get
    End Property

    Private Function FindUserRow(ByVal UserID As String) As DataRow
        Dim p As New Dictionary(Of String, Object) From {{"@UserID", UserID}}
        Dim ds As DataSet = mDA.ExecuteQuery("SELECT * FROM Users WHERE UserID = @UserID COLLATE NOCASE ORDER BY _ID", p)
        If ds.Tables(0).Rows.Count = 0 Then Return Nothing
        Return ds.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' Checks UserID and Password against the Users table. Right ones set CurrentUser and return
    ''' True: LoggedIn is True, or, where the password has expired, LoggedIn is False and
    ''' PassWordExpired True (the caller has a new one set). Wrong ones set CurrentUser to a user
    ''' that is neither logged in nor expired, set Status and return False.
    ''' </summary>
    Public Function Login(ByVal UserID As String, ByVal Password As String) As Boolean
        CurrentUser = Nothing
        mStatus = ""
        Try
            If String.IsNullOrEmpty(UserID) Then
                mStatus = "No user ID was entered."
                Return False
            End If
            Dim row As DataRow = FindUserRow(UserID)
            If row Is Nothing OrElse Not String.Equals(User.HashPassword(Password), row("Password").ToString(), StringComparison.OrdinalIgnoreCase) Then
                ' The caller gets a user that is neither logged in nor expired, and shows Status.
                mStatus = "Unknown user ID or wrong password."
                CurrentUser = New User(UserID, Nothing) With {.PassWordExpired = False}
                Return False
            End If
            Dim u As New User(row)
            u.LoggedIn = Not u.PassWordExpired
            If u.PassWordExpired Then mStatus = "The password has expired."
            CurrentUser = u
            Return True
        Catch ex As Exception
            mStatus = "Couldn't read the users: " & Utilities.getFullErrorMessage(ex)
            Return False
        End Try
    End Function

    ''' <summary>Inserts a new user (password expired), or updates the one with this UserID.</summary>
    Public Function SaveUser(ByVal U As User) As Boolean
        Try
            If U Is Nothing OrElse String.IsNullOrEmpty(U.UserID) Then
                mStatus = "The user has no user ID."
                Return False
            End If
            If FindUserRow(U.UserID) IsNot Nothing Then Return UpdateUser(U)
            If String.IsNullOrEmpty(U.Password) Then
                mStatus = "A new user needs a password."
                Return False
            End If
            Dim hash As String = User.HashPassword(U.Password)
            Dim p As New Dictionary(Of String, Object) From {
                {"@UserID", U.UserID}, {"@Password", hash}, {"@FirstName", U.FirstName},
                {"@LastName", U.LastName}, {"@IsAdmin", If(U.IsAdmin, 1, 0)}, {"@TagID", U.TagID}}
            ' A row made in the mobile file is marked for the sync (0); one made in the main
            ' database is left NULL.
            p.Add("@RowTransferred", If(mCompact, CObj(0), DBNull.Value))
            Dim n As Integer = mDA.ExecuteNonQuery(
                "INSERT INTO Users (UserID, Password, FirstName, LastName, IsAdmin, PasswordExpired, TagID, RowTransferred) " &
                "VALUES (@UserID, @Password, @FirstName, @LastName, @IsAdmin, 1, @TagID, @RowTransferred)", p)
            If n <> 1 Then
                mStatus = "The user was not saved."
                Return False
            End If
            U.StoredHash = hash
            U.PasswordChanged = False
            U.PassWordExpired = True
            mStatus = ""
            Return True
        Catch ex As Exception
            mStatus = "Couldn't save the user: " & Utilities.getFullErrorMessage(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the user's names, IsAdmin and TagID, and a newly set Password (which then no longer
    ''' expires; CurrentUser then counts as logged in). An empty new password is refused.
    ''' </summary>
    Public Function UpdateUser(ByVal U As User) As Boolean
        Try
            If U Is Nothing OrElse String.IsNullOrEmpty(U.UserID) Then
                mStatus = "The user has no user ID."
                Return False
            End If
            Dim p As New Dictionary(Of String, Object) From {
                {"@UserID", U.UserID}, {"@FirstName", U.FirstName}, {"@LastName", U.LastName},
                {"@IsAdmin", If(U.IsAdmin, 1, 0)}, {"@TagID", U.TagID}}
            Dim sql As String = "UPDATE Users SET FirstName = @FirstName, LastName = @LastName, IsAdmin = @IsAdmin, TagID = @TagID"
            ' A change in the mobile file is marked for the sync; the main database's flag is left.
            If mCompact Then sql &= ", RowTransferred = 0"
            Dim hash As String = Nothing
            If U.PasswordChanged Then
                If String.IsNullOrEmpty(U.Password) Then
                    mStatus = "The new password is empty."
                    Return False
                End If
                hash = User.HashPassword(U.Password)
                p.Add("@Password", hash)
                sql &= ", Password = @Password, PasswordExpired = 0"
            End If
            sql &= " WHERE UserID = @UserID COLLATE NOCASE"
            If mDA.ExecuteNonQuery(sql, p) < 1 Then
                mStatus = "No user " & U.UserID & " to update."
                Return False
            End If
            If hash IsNot Nothing Then
                U.StoredHash = hash
                U.PasswordChanged = False
                U.PassWordExpired = False
                If U Is CurrentUser Then U.LoggedIn = True
            End If
            mStatus = ""
            Return True
        Catch ex As Exception
            mStatus = "Couldn't update the user: " & Utilities.getFullErrorMessage(ex)
            Return False
        End Try
    End Function

End Class
