' Stand-in for NapexCommon.User, the maker's log-in account record (written from its callers in
' Armory): one row of the Users table. The table keeps a SHA-256 hash (hex) of the password.

Public Class User

    Public Property UserID As String
    Public Property FirstName As String
    Public Property LastName As String
    Public Property IsAdmin As Boolean
    Public Property TagID As String
    ''' <summary>True once UserSecurity.Login (or a password change after it) has let the user in.</summary>
    Public Property LoggedIn As Boolean
    ''' <summary>A new user's password is expired until its first change.</summary>
    Public Property PassWordExpired As Boolean

    Private mPassword As String
    ''' <summary>The hash stored in the Users table for this user (Nothing before the first save).</summary>
    Friend StoredHash As String
    ''' <summary>Password was set since the user was loaded or saved: the next save stores its hash.</summary>
    Friend PasswordChanged As Boolean

    ''' <summary>
    ''' Setting it marks a new password, stored (hashed) by UserSecurity.SaveUser/UpdateUser. For a
    ''' user read from the table it holds the stored hash until set.
    ''' </summary>
    Public Property Password As String
        Get
            Return mPassword
        End Get
        Set(ByVal value As String)
            mPassword = value
            PasswordChanged = True
        End Set
    End Property

    ''' <summary>A new user; its password is expired until first changed.</summary>
    Public Sub New(ByVal UserID As String, ByVal Password As String)
        Me.UserID = UserID
        Me.Password = Password
        PassWordExpired = True
    End Sub

    ''' <summary>A user from a row of "Select * from Users".</summary>
    Public Sub New(ByVal Row As DataRow)
        UserID = TextOf(Row, "UserID")
        FirstName = TextOf(Row, "FirstName")
        LastName = TextOf(Row, "LastName")
        TagID = TextOf(Row, "TagID")
        IsAdmin = Utilities.anythingToBoolean(Value(Row, "IsAdmin"))
        PassWordExpired = Utilities.anythingToBoolean(Value(Row, "PasswordExpired"))
        StoredHash = TextOf(Row, "Password")
        mPassword = StoredHash
        PasswordChanged = False
    End Sub

    Private Shared Function Value(ByVal Row As DataRow, ByVal Column As String) As Object
        If Row.Table.Columns.Contains(Column) Then Return Row(Column)
        Return Nothing
    End Function

    Private Shared Function TextOf(ByVal Row As DataRow, ByVal Column As String) As String
        Dim v As Object = Value(Row, Column)
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        Return v.ToString()
    End Function

    ''' <summary>SHA-256 of the UTF-8 password, as lower-case hex.</summary>
    Friend Shared Function HashPassword(ByVal Password As String) As String
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Dim bytes As Byte() = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(Password, "")))
            Dim sb As New Text.StringBuilder(64)
            For Each b As Byte In bytes
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString()
        End Using
    End Function

End Class
