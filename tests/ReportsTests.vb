Imports System.Reflection

' Reports and Sync HandHeld: each report form's Load writes its HTML file in the
' temp folder; SynchHandheld (what the Sync HandHeld button runs) exports to and loads from the
' HandHeld folder. Message boxes are closed by TestEnv.WithoutMessageBoxes.
Public Class ReportsTests

    ' Two types (Rifle listed first), two locations and five assets: checked out to Gate 1 two
    ' days ago, checked in, checked out to Tower today, and a Rifle out to Tower since yesterday.
    Private Shared Sub MakeAssets()
        TestEnv.NewWorkFolder()
        SysMgr.DBMgr.InsertAssetType("Rifle", 1)
        SysMgr.DBMgr.InsertAssetType("Portable Radio", 0)
        SysMgr.DBMgr.InsertLocation("Gate 1")
        SysMgr.DBMgr.InsertLocation("Tower")
        AddAsset("Portable Radio", "R-1", "O", Now.AddDays(-2), "DUTY", "Gate 1")
        AddAsset("Portable Radio", "R-2", "I", Now.AddDays(-2), "", "Gate 1")
        AddAsset("Portable Radio", "R-3", "O", Now, "TRAINING", "Tower")
        AddAsset("Rifle", "F-1", "O", Now.AddDays(-1), "MISC", "Tower")
        AddAsset("Rifle", "F-2", "I", Now.AddDays(-1), "", "")
    End Sub

    Private Shared Sub AddAsset(ByVal Type As String, ByVal Serial As String, ByVal Disposition As String, ByVal DateOut As DateTime, ByVal OutFor As String, ByVal Location As String)
        ' The serial is used as both TagID and SerialNumber, so the reports can be checked by
        ' serial. The date is formatted into the SQL text by String.Format using the current
        ' culture.
        SysMgr.DBMgr.DA.ExecuteNonQuery(String.Format("Insert Into Assets (AssetType, TagID, SerialNumber, Disposition, DateOut, CurrentUser, CheckedOutFor, CheckedOutLocation, AuthorizedBy) Values ('{0}', '{1}', '{1}', '{2}', '{3}', 'Jane Doe - Day', '{4}', '{5}', 'Sgt Smith')", Type, Serial, Disposition, DateOut, OutFor, Location))
    End Sub

    ''' <summary>
    ''' Deletes the old file first, so that reading it afterwards proves this form's Load wrote it.
    ''' GetTempPath ends with a separator, so plain concatenation builds the path.
    ''' </summary>
    Private Shared Function Report(ByVal f As Form, ByVal FileName As String) As String
        File.Delete(Path.GetTempPath + FileName)
        WithoutMessageBoxes(AddressOf f.Show)
        Return File.ReadAllText(Path.GetTempPath + FileName)
    End Function

    <Fact>
    Public Sub InventorySummaryCountsEachType()
        MakeAssets()
        Using f As New frmInventorySummary
            Dim html As String = Report(f, "CurrentInventory.html")
            ' quantity, issued, armory, training, OOS, misc, total out
            Assert.Contains("<b>PORTABLE RADIO</b></td><td>3</td><td>1</td><td>1</td><td>1</td><td>OOS</td><td>0</td><td>2</td>", html)
            ' Rifle has 2 assets: F-2 is in the armory and F-1 is out for MISC, so the total out
            ' is 1. Portable Radio has R-1 issued for DUTY, R-2 in the armory and R-3 out for
            ' TRAINING, so 2 are out.
            Assert.Contains("<b>RIFLE</b></td><td>2</td><td>0</td><td>1</td><td>0</td><td>OOS</td><td>1</td><td>1</td>", html)
        End Using
    End Sub

    <Fact>
    Public Sub AssetReportListsCheckedOutAssetsOfRadioTypeFirst()
        MakeAssets()
        Using f As New frmAssetReport
            Dim html As String = Report(f, "AssetReport.html")
            ' The type list opens on Portable Radio. Only the radios that are out are listed: R-2
            ' is checked in and F-1 is a Rifle.
            Assert.Equal("Portable Radio", f.cboAssetTypes.Text)
            Assert.Contains("<b>R-1</b></td><td>Jane Doe - </td><td>DUTY</td><td>Gate 1</td><td>Sgt Smith</td>", html)
            Assert.Contains("<b>R-3</b></td><td>Jane Doe - </td><td>TRAINING</td><td>Tower</td>", html)
            Assert.DoesNotContain("R-2", html)
            Assert.DoesNotContain("F-1", html)
        End Using
    End Sub

    <Fact>
    Public Sub LocationReportListsCheckedOutAssetsThereAndShowAllListsEvery()
        MakeAssets()
        ' A serial containing &, < and > checks that the report encodes the record's text for
        ' HTML.
        AddAsset("Rifle", "F&3 <new>", "O", Now, "", "Gate 1")
        Using f As New frmLocationReport
            Dim html As String = Report(f, "LocationReport.html")
            Assert.Contains("<b>R-1</b>", html)
            ' A record's text is shown as text.
            Assert.Contains("<b>F&amp;3 &lt;new&gt;</b>", html)
            Assert.DoesNotContain("R-2", html)
            Assert.DoesNotContain("F-1", html)
            f.btnShowAll.PerformClick()
            html = File.ReadAllText(Path.GetTempPath + "LocationReport.html")
            ' Splitting on "<tr align" yields one more piece than there are rows. Six rows matches
            ' the five assets from MakeAssets plus the one added here, including the checked-in
            ' ones.
            Assert.Equal(6, html.Split(New String() {"<tr align"}, StringSplitOptions.None).Length - 1)
        End Using
    End Sub

    <Fact>
    Public Sub OverDueCheckOutsAreOutSinceBeforeToday()
        MakeAssets()
        ' R-1 has been out for two days and F-1 since yesterday. R-3, out today, and the
        ' checked-in assets are not overdue.
        Dim serials As List(Of String) = SysMgr.DBMgr.GetOverDueCheckOuts.ConvertAll(Function(a) a.SerialNumber)
        Assert.Equal(New String() {"R-1", "F-1"}, serials)
    End Sub

    Private Shared Sub SynchHandheld()
        ' The handheld stand-in copies to the program's folder; under xunit the assembly runs from a
        ' shadow copy, so the desktop folder is pointed at the program's folder here.
        Globals.DeskTopDirectory = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\"
        ' Unlike the work folder, the program's folder is shared between tests. Any BackUp folder
        ' and exported XML files left there by an earlier test are removed first.
        If Directory.Exists(DeskTopDirectory & "BackUp") Then Directory.Delete(DeskTopDirectory & "BackUp", True)
        For Each s As String In New String() {"AllQualifications.XML", "AllEmployees.XML", "AllAssets.XML", "AssetUpdates.XML"}
            File.Delete(DeskTopDirectory & s)
        Next
        Using f As New frmStartUp
            ' SynchHandheld is private on frmStartUp, so it is invoked by reflection. The form is
            ' created but never shown.
            WithoutMessageBoxes(Sub() GetType(frmStartUp).GetMethod("SynchHandheld", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub SyncHandHeldExportsListsAndLoadsQualificationsAndAssetUpdates()
        MakeAssets()
        Dim q As New QualificationDefinition
        q.Description = "Rifle Qual"
        SysMgr.DBMgr.SaveQualificationDefinition(q)
        SysMgr.DBMgr.InsertEmployee(New EmployeeRecord With {.FirstName = "Jane", .LastName = "Doe", .TagID = "E004010000000001", .EmployeeId = "101"})
        Directory.CreateDirectory("HandHeld")
        ' EmployeeID 1 and QualID 1 are the first employee and the first definition saved into the
        ' fresh database. The dates are concatenated as text using the current culture.
        File.WriteAllText("HandHeld/NewUserQuals.XML", "<NewUserQuals><Qual><EmployeeID>1</EmployeeID><QualID>1</QualID><QualDate>" & #1/5/2026# & "</QualDate><ExpirationDate>" & #1/5/2027# & "</ExpirationDate><SerialNumber>F-1</SerialNumber></Qual></NewUserQuals>")
        File.WriteAllText("HandHeld/AssetUpdates.XML", "<AssetUpdates><Asset><AssetID>5</AssetID><CleaningDate>" & #2/3/2026# & "</CleaningDate></Asset></AssetUpdates>")

        SynchHandheld()

        Assert.Contains("<QualDescription>Rifle Qual</QualDescription>", File.ReadAllText("HandHeld/AllQualifications.XML"))
        Assert.Contains("<TagID>E004010000000001</TagID>", File.ReadAllText("HandHeld/AllEmployees.XML"))
        Assert.Contains("<SerialNumber>F-2</SerialNumber>", File.ReadAllText("HandHeld/AllAssets.XML"))
        ' Only the three exported lists remain in HandHeld, and the two input files are gone.
        ' BackUp then holds two files.
        Assert.Equal(3, Directory.GetFiles("HandHeld").Length)
        Assert.Equal(#1/5/2027#, SysMgr.DBMgr.GetAllEmployeeQualifications(1)(0).ExpirationDate)
        ' Index 4 is the fifth asset, F-2, which is the asset with AssetID 5 named in the update
        ' file.
        Assert.Equal(#2/3/2026#, SysMgr.DBMgr.GetAllAssets(4).CleaningDate)
        Assert.Equal("Jane", SysMgr.DBMgr.GetAllAssets(4).CurrentUser.FirstName)
        Assert.Equal(2, Directory.GetFiles(DeskTopDirectory & "BackUp").Length)
    End Sub

    <Fact>
    Public Sub SyncHandHeldWithOnlyAssetUpdatesMovesThemIntoBackUp()
        MakeAssets()
        Directory.CreateDirectory("HandHeld")
        File.WriteAllText("HandHeld/AssetUpdates.XML", "<AssetUpdates><Asset><AssetID>5</AssetID><CleaningDate>" & #2/3/2026# & "</CleaningDate></Asset></AssetUpdates>")

        SynchHandheld()

        Assert.Equal(#2/3/2026#, SysMgr.DBMgr.GetAllAssets(4).CleaningDate)
        ' An update file alone is still loaded. It is not left in the program folder, and BackUp
        ' holds exactly one file.
        Assert.False(File.Exists(DeskTopDirectory & "AssetUpdates.XML"))
        Assert.Single(Directory.GetFiles(DeskTopDirectory & "BackUp"))
    End Sub

    <Fact>
    Public Sub SyncHandHeldWithoutDeviceWritesNothing()
        TestEnv.NewWorkFolder()
        ' No HandHeld folder is created here, so the sync writes no export file.
        SynchHandheld()
        Assert.False(File.Exists(DeskTopDirectory & "AllQualifications.XML"))
    End Sub
End Class
