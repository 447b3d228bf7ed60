' Setup: frmSetup's settings and lists through its controls, and the backup behind it.
Public Class SetupTests

    <Fact>
    Public Sub BeforeLogInListsAreOffAndSaveBuildsConnectionString()
        TestEnv.NewWorkFolder()
        ' Clearing the manager, the user security and the connection string gives the state before
        ' any log-in. In that state the list tabs and the backup button are disabled.
        Globals.SysMgr = Nothing
        Globals.UserSec = Nothing
        Armory.My.Settings.SQLConnectionString = ""
        Using f As New frmSetup
            f.Show()
            Assert.False(f.tpLocations.Enabled)
            Assert.False(f.btnBackUp.Enabled)
            f.txtDBServerName.Text = "dbserver\SqlExpress"
            f.txtDBName.Text = "Armory"
            f.txtDBUserID.Text = "armory"
            f.txtDBPassWord.Text = "x"
            f.btnSave.PerformClick()
        End Using
        ' Saving builds from these four fields exactly the connection string the tests use for the
        ' main database.
        Assert.Equal(TestEnv.MainConnection, Armory.My.Settings.SQLConnectionString)
    End Sub

    <Fact>
    Public Sub ListsAreAddedAndRemovedThroughSetup()
        TestEnv.NewWorkFolder()
        Using f As New frmSetup
            f.Show()
            f.tcSetup.SelectedTab = f.tpLocations
            f.txtLocation.Text = "Front Desk"
            f.btnAddLocation.PerformClick()
            ' Each add is checked through DBManager or SysMgr, so the controls are shown to have
            ' written to the database.
            Assert.Equal({"Front Desk"}, SysMgr.DBMgr.GetAllLocations)
            f.tcSetup.SelectedTab = f.tpAssetTypes
            f.txtAssetType.Text = "Rifle"
            f.chkUseDates.Checked = True
            f.btnAddAssetType.PerformClick()
            Assert.Equal({"Rifle"}, SysMgr.AssetTypes)
            Assert.True(SysMgr.DBMgr.GetAssetByName("Rifle").UseDates)
            f.tcSetup.SelectedTab = f.tpQualifications
            f.txtQualification.Text = "Rifle range"
            f.btnAddQualification.PerformClick()
            Assert.Equal("Rifle range", SysMgr.DBMgr.GetAllQualificationDefinitions()(0).Description)
            f.tcSetup.SelectedTab = f.tpUsers
            f.txtUserID.Text = "jdoe"
            f.txtPassword.Text = "pw1"
            f.btnSaveUser.PerformClick()
            ' The user saved on the Users tab can log in. After the delete below the same log-in
            ' fails.
            Assert.True(UserSec.Login("jdoe", "pw1"))

            f.tcSetup.SelectedTab = f.tpLocations
            f.lstLocations.SelectedItem = "Front Desk"
            f.btnRemoveLocation.PerformClick()
            f.tcSetup.SelectedTab = f.tpAssetTypes
            f.lstAssetTypes.SelectedItem = "Rifle"
            f.btnDeleteAssetType.PerformClick()
            f.tcSetup.SelectedTab = f.tpQualifications
            ' Items(0) is the only qualification and the only user added in this test.
            f.lvQualifications.Items(0).Selected = True
            f.btnRemoveQualification.PerformClick()
            f.tcSetup.SelectedTab = f.tpUsers
            f.lvUsers.Items(0).Selected = True
            f.btnDeleteUser.PerformClick()
        End Using
        Assert.Empty(SysMgr.DBMgr.GetAllLocations)
        Assert.Empty(SysMgr.AssetTypes)
        Assert.Empty(SysMgr.DBMgr.GetAllQualificationDefinitions)
        Assert.False(UserSec.Login("jdoe", "pw1"))
    End Sub

    <Fact>
    Public Sub BackUpWritesTheDatabaseToTheGivenFile()
        Dim folder As String = TestEnv.NewWorkFolder()
        Armory.My.Settings.DBName = "Armory"
        ' The backup is written to the path given, inside the work folder, and BackUpDatabase
        ' returns True.
        Assert.True(SysMgr.DBMgr.BackUpDatabase(Path.Combine(folder, "Armory.bak")))
        Assert.True(File.Exists(Path.Combine(folder, "Armory.bak")))
    End Sub

    <Fact>
    Public Sub CheckReaderFindsOnlyAPortWithAReader()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        ' A Com2 folder stands for a reader on that port, while Com9 has no folder. Only the port
        ' with a reader is reported.
        Assert.True(S002Controller.DetectReader("Com2"))
        Assert.False(S002Controller.DetectReader("Com9"))
    End Sub
End Class
