' Start and log in: frmLogin logs in through UserSecurity as frmStartUp_Load uses it.
Public Class LoginTests

    ''' <summary>
    ''' Fills the form, clicks OK and disposes the form. The result is UserSec.CurrentUser, so it
    ''' reflects the state UserSecurity kept after the click.
    ''' </summary>
    Private Shared Function LogIn(ByVal UserID As String, ByVal Password As String) As User
        Using f As New frmLogin(UserSec)
            f.Show()
            f.txtUserID.Text = UserID
            f.txtPassword.Text = Password
            f.btnOK.PerformClick()
        End Using
        Return UserSec.CurrentUser
    End Function

    <Fact>
    Public Sub SeededAdminChangesExpiredPasswordThenLogsIn()
        TestEnv.NewWorkFolder()
        Dim admin As New User("Admin", "12345678")
        admin.IsAdmin = True
        ' A fresh work folder starts with no users, so the admin saved next is the only one.
        Assert.Equal(0, UserSec.UserCount)
        Assert.True(UserSec.SaveUser(admin))

        Dim u As User = LogIn("Admin", "12345678")
        ' The seeded password is accepted but marked expired, so the user is not logged in until
        ' UpdateUser stores a new password.
        Assert.False(u.LoggedIn)
        Assert.True(u.PassWordExpired)
        u.Password = "new-secret"
        Assert.True(UserSec.UpdateUser(u))

        u = LogIn("Admin", "new-secret")
        Assert.True(u.LoggedIn)
        Assert.True(u.IsAdmin)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsNeitherLoggedInNorExpired()
        TestEnv.NewWorkFolder()
        UserSec.SaveUser(New User("Admin", "12345678"))
        Dim u As User = LogIn("Admin", "wrong")
        Assert.False(u.LoggedIn)
        Assert.False(u.PassWordExpired)
        ' A failed log-in leaves a non-empty status text for the form to show.
        Assert.NotEqual("", UserSec.Status)
    End Sub
End Class
