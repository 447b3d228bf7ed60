Imports NapexCommon

''' <summary>
''' Takes a user ID and password and logs in through the UserSecurity it is given, which leaves
''' UserSec.CurrentUser set. Cancel closes without logging anybody in.
''' </summary>
Public Class frmLogin
    Private UserSec As UserSecurity

    Public Sub New(ByVal US As UserSecurity)
        InitializeComponent()
        UserSec = US
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            UserSec.Login(Me.txtUserID.Text, Me.txtPassword.Text)
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
