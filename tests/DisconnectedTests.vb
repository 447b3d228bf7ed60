' Working disconnected: Work Disconnected copies the main database into the mobile file,
' the work goes to the mobile file, Sync Remote Data brings it back, and the start asks about
' records to transfer; through the DBManager calls frmStartUp and the forms make.
Public Class DisconnectedTests

    ''' <summary>
    ''' Runs SyncMobileToMainDB (or CreateSQLCEDatabase, as Work Disconnected does) answering each
    ''' of its message boxes with Yes (a MsgBox left open blocks the test) and returns how many it
    ''' showed.
    ''' </summary>
    Private Shared Function SyncAnswering(ByVal DB As DBManager, Optional ByVal NewMobileFile As Boolean = False) As Integer
        Dim shown As Integer = 0
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
                                       Dim f As Form = Application.OpenForms(i)
                                       If f.Modal AndAlso f.DialogResult = DialogResult.None Then
                                           shown += 1
                                           f.DialogResult = DialogResult.Yes
                                       End If
                                   Next
                               End Sub
            t.Start()
            If NewMobileFile Then DB.CreateSQLCEDatabase(True, True) Else DB.SyncMobileToMainDB()
        End Using
        Return shown
    End Function

    Private Shared Function NewAsset(ByVal TagID As String, ByVal Serial As String) As AssetRecord
        Return New AssetRecord With {.Type = "HandGun", .TagID = TagID, .SerialNumber = Serial, .DateCheckedIn = Now,
                                     .CleaningDate = Now, .TestFireDate = Now, .InspectionDate = Now}
    End Function

    <Fact>
    Public Sub WorkDoneDisconnectedReachesTheMainDatabase()
        TestEnv.NewWorkFolder()
        Dim main As DBManager = SysMgr.DBMgr
        For Each t As String In New String() {"A000000000000001", "A000000000000002", "A000000000000003"}
            Assert.True(main.InsertAssRec(NewAsset(t, "SN-" & t.Substring(15)), ""))
        Next
        Assert.True(main.InsertEmployee(New EmployeeRecord With {.FirstName = "Jane", .LastName = "Doe", .TagID = "E000000000000001", .EmployeeId = "1001"}))

        ' Work Disconnected, then the start runs again against the mobile file.
        Assert.True(main.CreateSQLCEDatabase(True, True))
        Globals.WORKING_DISCONNECTED = True
        Globals.SysMgr = New SystemManager
        Dim ce As DBManager = SysMgr.DBMgr
        Assert.Equal(3, ce.GetAllAssets.Count)
        Assert.Equal("Doe", ce.GetEmployeeByTagID("E000000000000001").LastName)

        ' A check-out, an edit, a new asset and a delete.
        Dim emp As EmployeeRecord = ce.GetEmployeeByTagID("E000000000000001")
        Dim a As AssetRecord = ce.GetAssetByTagID("A000000000000001")
        a.Disposition = "O"
        a.CurrentUser = emp
        a.CurrentUserID = emp.DB_ID
        Assert.True(ce.UpdateAsset(a))
        a = ce.GetAssetByTagID("A000000000000002")
        a.SerialNumber = "SN-2B"
        Assert.True(ce.UpdateAsset(a))
        Assert.True(ce.InsertAssRec(NewAsset("A000000000000004", "SN-4"), ""))
        Assert.True(ce.DeleteAssetByID(ce.GetAssetByTagID("A000000000000003").AssetID))

        ' Sync Remote Data: the deletion prompt and the summary, no false error message.
        Assert.Equal(2, SyncAnswering(ce))

        Dim back As New DBManager(TestEnv.MainConnection)
        Assert.Equal("O", back.GetAssetByTagID("A000000000000001").Disposition)
        Assert.Equal(emp.DB_ID, back.GetAssetByTagID("A000000000000001").CurrentUserID)
        Assert.Equal("SN-2B", back.GetAssetByTagID("A000000000000002").SerialNumber)
        Assert.False(back.AssetExists("A000000000000003"))
        Assert.Equal("SN-4", back.GetAssetByTagID("A000000000000004").SerialNumber)
        Assert.False(ce.MobileRecordsToTransfer)
    End Sub

    <Fact>
    Public Sub CheckOutDisconnectedTakesQualificationsFromTheMobileFile()
        CheckoutTests.Setup()
        Assert.True(SysMgr.DBMgr.CreateSQLCEDatabase(True, True))
        Globals.WORKING_DISCONNECTED = True
        Globals.SysMgr = New SystemManager
        ' A real disconnection: the main database file is moved away.
        File.Move(Path.Combine("dbserver", "SqlExpress", "Armory"), "Armory.away")
        Using f As New frmCheckInOut
            f.Show()
            CheckoutTests.Read(CheckoutTests.Badge, CheckoutTests.Rifle, CheckoutTests.Pistol)
            Assert.Contains("Qualification expired on", f.lblStatusMessage.Text)
            f.Close()
        End Using
        Assert.Equal("O", SysMgr.DBMgr.GetAssetByTagID(CheckoutTests.Rifle).Disposition)
        Assert.Equal("I", SysMgr.DBMgr.GetAssetByTagID(CheckoutTests.Pistol).Disposition)
    End Sub

    <Fact>
    Public Sub CheckOutDisconnectedAfterADeletionGoesToTheQualifiedEmployee()
        Dim emp As EmployeeRecord = CheckoutTests.Setup(DeletedFirst:=True)
        Assert.True(SysMgr.DBMgr.CreateSQLCEDatabase(True, True))
        Globals.WORKING_DISCONNECTED = True
        Globals.SysMgr = New SystemManager
        Using f As New frmCheckInOut
            f.Show()
            CheckoutTests.Read(CheckoutTests.Badge, CheckoutTests.Rifle)
            f.Close()
        End Using
        Dim a As AssetRecord = SysMgr.DBMgr.GetAssetByTagID(CheckoutTests.Rifle)
        Assert.Equal("O", a.Disposition)
        Assert.Equal(emp.DB_ID, a.CurrentUserID)
    End Sub

    <Fact>
    Public Sub PasswordChangedDisconnectedReachesOnlyThatUser()
        TestEnv.NewWorkFolder()
        Assert.True(UserSec.SaveUser(New User("Admin", "12345678") With {.TagID = ""}))
        Assert.True(UserSec.SaveUser(New User("Clerk", "abcdefgh") With {.TagID = ""}))
        Assert.True(SysMgr.DBMgr.CreateSQLCEDatabase(True, True))

        ' The expired password is changed at a log-in to the mobile file, as frmStartUp_Load does.
        Dim ceSec As New UserSecurity("Data Source=" & Armory.My.Settings.SQLCEFileLocation & ";", DataAccess.enumDBType.SQLCE)
        Assert.True(ceSec.Login("Admin", "12345678"))
        ceSec.CurrentUser.Password = "new-secret"
        Assert.True(ceSec.UpdateUser(ceSec.CurrentUser))
        Assert.Equal(1, SyncAnswering(SysMgr.DBMgr))

        Assert.True(UserSec.Login("Admin", "new-secret"))
        Assert.True(UserSec.Login("Clerk", "abcdefgh"))
    End Sub

    <Fact>
    Public Sub PromptComesOnlyForUntransferredRowsInTheMobileFile()
        TestEnv.NewWorkFolder()
        Dim main As DBManager = SysMgr.DBMgr
        Assert.True(main.InsertAssRec(NewAsset("A000000000000001", "SN-1"), ""))
        Dim a As AssetRecord = main.GetAssetByTagID("A000000000000001")
        Assert.True(main.UpdateAsset(a))
        Assert.False(main.MobileRecordsToTransfer)

        Assert.True(main.CreateSQLCEDatabase(True, True))
        Assert.False(main.MobileRecordsToTransfer)

        ' A row added while disconnected has RowTransferred NULL.
        Assert.True(New DBManager("Data Source=" & Armory.My.Settings.SQLCEFileLocation & ";", True).InsertAssRec(NewAsset("A000000000000002", "SN-2"), ""))
        Assert.True(main.MobileRecordsToTransfer)

        ' A sync while the main database is away keeps the row for the next sync, and so does
        ' Work Disconnected's new mobile file, after the transfer it asks for.
        File.Move(Path.Combine("dbserver", "SqlExpress", "Armory"), "Armory.away")
        SyncAnswering(main)
        SyncAnswering(main, NewMobileFile:=True)
        File.Move("Armory.away", Path.Combine("dbserver", "SqlExpress", "Armory"))
        Assert.True(main.MobileRecordsToTransfer)
        SyncAnswering(main)
        Assert.True(main.AssetExists("A000000000000002"))
    End Sub
End Class
