''' <summary>
''' Shows and saves the settings, and keeps the lists that no other screen offers. Before log-in
''' (SysMgr and UserSec are Nothing) only the settings can be changed.
''' </summary>
Public Class frmSetup

    ''' <summary>
    ''' Every setting is copied into its control before anything touches the database, so the
    ''' settings still show if a list load throws. That exception lands in the Catch, and the lists
    ''' after it stay empty.
    ''' </summary>
    Private Sub frmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtDBServerName.Text = My.Settings.DBServerName
            txtDBName.Text = My.Settings.DBName
            txtDBUserID.Text = My.Settings.DBUserID
            txtDBPassWord.Text = My.Settings.DBPassWord
            txtSQLCEFileLocation.Text = My.Settings.SQLCEFileLocation
            txtBackUpLocation.Text = My.Settings.BackUpLocation
            ' A value that is not in the list (the default DP120) leaves nothing selected.
            cboReaderType.SelectedItem = My.Settings.ReaderType
            txtS002ComPort.Text = My.Settings.S002ComPort
            txtL400IPAddress.Text = My.Settings.L400IPAddress
            chkL400UseUSB.Checked = My.Settings.L400UseUSB
            nudInventoryAntennaPower.Value = My.Settings.InventoryAntennaPower
            nudCheckOutWindowAntennaPower.Value = My.Settings.CheckOutWindowAntennaPower

            ' Each list load and the backup button go through SysMgr.DBMgr. With either global
            ' missing they are disabled instead of loaded, and the label tells the user to log in.
            If Globals.SysMgr Is Nothing OrElse Globals.UserSec Is Nothing Then
                tpLocations.Enabled = False
                tpAssetTypes.Enabled = False
                tpQualifications.Enabled = False
                tpUsers.Enabled = False
                btnBackUp.Enabled = False
                lblLogInNeeded.Visible = True
            Else
                LoadLocations()
                LoadAssetTypes()
                LoadQualifications()
                LoadUsers()
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The four database values are stored first, because the connection string is then built from
    ''' those saved settings rather than from the boxes. DialogResult becomes OK only after Save
    ''' returns. Any exception skips it, so a dialog shown with ShowDialog stays open with the error
    ''' shown.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            My.Settings.DBServerName = txtDBServerName.Text
            My.Settings.DBName = txtDBName.Text
            My.Settings.DBUserID = txtDBUserID.Text
            My.Settings.DBPassWord = txtDBPassWord.Text
            ' DBManager.New only logs a failure, so this needs no reachable database.
            My.Settings.SQLConnectionString = New DBManager().CreateConnectionString(My.Settings.DBServerName, My.Settings.DBName, My.Settings.DBUserID, My.Settings.DBPassWord)
            My.Settings.SQLCEFileLocation = txtSQLCEFileLocation.Text
            My.Settings.BackUpLocation = txtBackUpLocation.Text
            ' Text is saved rather than SelectedItem, so whatever the combo box shows is stored
            ' even if it is not one of its items.
            My.Settings.ReaderType = cboReaderType.Text
            My.Settings.S002ComPort = txtS002ComPort.Text
            My.Settings.L400IPAddress = txtL400IPAddress.Text
            My.Settings.L400UseUSB = chkL400UseUSB.Checked
            My.Settings.InventoryAntennaPower = nudInventoryAntennaPower.Value
            My.Settings.CheckOutWindowAntennaPower = nudCheckOutWindowAntennaPower.Value
            My.Settings.Save()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnCheckReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckReader.Click
        ' The port is taken from the box, not from the saved setting, so a port can be tried
        ' before Save is pressed.
        If S002Controller.DetectReader(txtS002ComPort.Text) Then
            MsgBox("S002 reader found on " & txtS002ComPort.Text)
        Else
            MsgBox("No S002 reader found on " & txtS002ComPort.Text)
        End If
    End Sub

    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click
        Try
            ' BackUpDatabase takes the full target path, so the file is named here, in the backup
            ' location.
            Dim BackUpFile As String = IO.Path.Combine(txtBackUpLocation.Text, My.Settings.DBName & "_" & Format(Now, "yyyyMMddHHmmss") & ".bak")
            ' The folder comes from the unsaved box but the name from the saved DBName. The
            ' "yyyyMMddHHmmss" stamp is 14 digits down to the second, so backups made in different
            ' seconds never overwrite each other. A False result and a thrown exception give
            ' different messages.
            If SysMgr.DBMgr.BackUpDatabase(BackUpFile) Then
                MsgBox("Database backed up to " & BackUpFile)
            Else
                MsgBox("Database was not backed up")
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub LoadLocations()
        lstLocations.Items.Clear()
        ' The list is cleared and refilled from the database after every successful add or remove,
        ' so it always reflects the table rather than local edits.
        For Each Loc As String In SysMgr.DBMgr.GetAllLocations
            lstLocations.Items.Add(Loc)
        Next
    End Sub

    Private Sub btnAddLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLocation.Click
        Try
            ' A False return and an exception are reported separately. Here and in the other list
            ' handlers, only ex.Message is shown, not the full error chain used above.
            If SysMgr.DBMgr.InsertLocation(txtLocation.Text) Then
                LoadLocations()
            Else
                MsgBox("Location was not added")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnRemoveLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveLocation.Click
        Try
            ' With nothing selected the click does nothing, and no message is shown.
            If lstLocations.SelectedItem Is Nothing Then Return
            If SysMgr.DBMgr.RemoveLocation(lstLocations.SelectedItem) Then
                LoadLocations()
            Else
                MsgBox("Location was not removed")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SystemManager reads the asset types only once, and New Asset lists SysMgr.AssetTypes, so
    ''' they are read again here.
    ''' </summary>
    Private Sub LoadAssetTypes()
        SysMgr.AssetTypes = SysMgr.DBMgr.GetAllAssetTypes
        lstAssetTypes.Items.Clear()
        For Each AS_Type As String In SysMgr.AssetTypes
            lstAssetTypes.Items.Add(AS_Type)
        Next
    End Sub

    Private Sub btnAddAssetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAssetType.Click
        Try
            ' The Use Dates box is passed as 1 or 0 rather than as a Boolean.
            If SysMgr.DBMgr.InsertAssetType(txtAssetType.Text, If(chkUseDates.Checked, 1, 0)) Then
                LoadAssetTypes()
            Else
                MsgBox("Asset type was not added")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnDeleteAssetType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAssetType.Click
        Try
            If lstAssetTypes.SelectedItem Is Nothing Then Return
            ' Reloading through LoadAssetTypes also replaces SysMgr.AssetTypes, so other screens
            ' see the deletion.
            If SysMgr.DBMgr.DeleteAssetType(lstAssetTypes.SelectedItem) Then
                LoadAssetTypes()
            Else
                MsgBox("Asset type was not deleted")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnUpdateDates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateDates.Click
        ' The dialog gets the shared SysMgr. The lists here are not reloaded when it closes.
        Dim f As New frmUpdateDates(SysMgr)
        f.ShowDialog()
    End Sub

    Private Sub LoadQualifications()
        Dim LI As ListViewItem = Nothing
        lvQualifications.Items.Clear()
        ' Each item's Tag keeps its QualificationDefinition, so removal passes the whole object
        ' back rather than looking it up by description.
        For Each QD As QualificationDefinition In SysMgr.DBMgr.GetAllQualificationDefinitions
            LI = lvQualifications.Items.Add(QD.Description)
            LI.Tag = QD
        Next
    End Sub

    Private Sub btnAddQualification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddQualification.Click
        ' Only Description is filled in before SaveQualificationDefinition is asked to store the
        ' new definition.
        Dim QD As New QualificationDefinition
        Try
            QD.Description = txtQualification.Text
            If SysMgr.DBMgr.SaveQualificationDefinition(QD) Then
                LoadQualifications()
            Else
                MsgBox("Qualification was not added")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnRemoveQualification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveQualification.Click
        Try
            If lvQualifications.SelectedItems.Count = 0 Then Return
            ' Only the first selected qualification is removed, even when several are selected.
            If SysMgr.DBMgr.RemoveQualificationDefinition(lvQualifications.SelectedItems(0).Tag) Then
                LoadQualifications()
            Else
                MsgBox("Qualification was not removed")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LoadUsers()
        lvUsers.Items.Clear()
        For Each U As User In SysMgr.DBMgr.GetAllAppUsers
            ' The subitems are UserID, first name, last name and IsAdmin as "True" or "False". The
            ' first column is the UserID that the delete handler reads back.
            lvUsers.Items.Add(New ListViewItem(New String() {U.UserID, U.FirstName, U.LastName, U.IsAdmin.ToString}))
        Next
    End Sub

    Private Sub btnSaveUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveUser.Click
        ' This constructor sets Password, which marks it changed. SaveUser then inserts a new ID
        ' with an expired password. For an ID already in the table (matched case-blind), it hands
        ' off to UpdateUser, which stores the new hash and clears the expiry. So saving an
        ' existing user with the password box empty fails with "The new password is empty", and
        ' Status carries that text into the message.
        Dim U As New User(txtUserID.Text, txtPassword.Text)
        Try
            U.FirstName = txtFirstName.Text
            U.LastName = txtLastName.Text
            U.IsAdmin = chkIsAdmin.Checked
            If UserSec.SaveUser(U) Then
                LoadUsers()
            Else
                MsgBox("User was not saved:  " & UserSec.Status)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteUser.Click
        Try
            If lvUsers.SelectedItems.Count = 0 Then Return
            ' Deletion goes straight through DBMgr by the UserID text, not through UserSec.
            If SysMgr.DBMgr.DeleteUserByID(lvUsers.SelectedItems(0).Text) Then
                LoadUsers()
            Else
                MsgBox("User was not deleted")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
