' Inventory and Check In / Check Out: frmInventory and frmCheckInOut take tag reads
' from SysMgr.TagRead as the program's reader delivers them.
Public Class CheckoutTests
    Friend Const Badge As String = "E0040100000000B1"
    Friend Const Rifle As String = "E004010000000001"
    Friend Const Pistol As String = "E004010000000002"
    Private Const Shotgun As String = "E004010000000003"
    Private Const Radio As String = "E004010000000004"

    ' Jane holds Rifle (valid) and Pistol (expired); each asset needs the qualification named
    ' after it, the radio needs Shotgun. DeletedFirst leaves a gap before Jane's _ID.
    Friend Shared Function Setup(Optional ByVal DeletedFirst As Boolean = False) As EmployeeRecord
        ' The current user Sgt is what later shows as AuthorizedBy on a checkout and as UserID in
        ' ActionLog.
        TestEnv.NewWorkFolder()
        UserSec.CurrentUser = New User("Sgt", "x")
        Dim db As DBManager = SysMgr.DBMgr
        If DeletedFirst Then
            ' The temporary employee is inserted and then deleted, so Jane is not the first row
            ' inserted into the fresh table.
            db.InsertEmployee(New EmployeeRecord With {.FirstName = "Temp", .LastName = "Worker", .TagID = "E0040100000000B9"})
            db.DeleteEmployeeById(db.GetEmployeeByTagID("E0040100000000B9").DB_ID)
        End If
        db.InsertLocation("Gate")
        db.InsertLocation("Range")
        Dim emp As New EmployeeRecord With {.FirstName = "Jane", .LastName = "Doe", .TagID = Badge, .EmployeeId = "1001", .Shift = "Day"}
        db.InsertEmployee(emp)
        emp = db.GetEmployeeByTagID(Badge)
        Dim reason As String = ""
        ' The IDs 1, 2 and 3 used below rely on Rifle, Pistol and Shotgun taking those IDs in the
        ' order they are saved into the new database.
        For Each q In {"Rifle", "Pistol", "Shotgun"}
            db.SaveQualificationDefinition(New QualificationDefinition With {.Description = q})
        Next
        ' Qualification 1 runs from a year ago to a year ahead and is valid. Qualification 2 ended
        ' yesterday and has expired.
        db.SaveEmployeeQualification(emp.DB_ID, 1, Now.AddYears(-1), Now.AddYears(1), "")
        db.SaveEmployeeQualification(emp.DB_ID, 2, Now.AddYears(-2), Now.AddDays(-1), "")
        For Each a In {New With {.Tag = Rifle, .Type = "Rifle", .Qual = 1}, New With {.Tag = Pistol, .Type = "Pistol", .Qual = 2},
                       New With {.Tag = Shotgun, .Type = "Shotgun", .Qual = 3}, New With {.Tag = Radio, .Type = "Portable Radio", .Qual = 3}}
            ' The serial is SN plus the tag's last hex digit, so Rifle E004010000000001 gets SN1.
            db.InsertAssRec(New AssetRecord With {.TagID = a.Tag, .Type = a.Type, .SerialNumber = "SN" & a.Tag.Substring(15), .DateCheckedIn = Now, .CleaningDate = Now, .TestFireDate = Now, .InspectionDate = Now}, reason)
            Dim id As Integer = db.GetAssetByTagID(a.Tag).AssetID
            db.SaveAssetQualifications(id, New AssetQualification(id, a.Qual))
        Next
        Return emp
    End Function

    Friend Shared Sub Read(ByVal ParamArray Tags() As String)
        For Each t In Tags
            ' The program's tag-read handler is called directly, with Nothing as sender and one
            ' tag per call in the given order. Each read is handled before Read returns, so the
            ' assertions can follow at once.
            SysMgr.mS002ctrl_RFIDTagsRead(Nothing, New List(Of ULong) From {Convert.ToUInt64(t, 16)})
        Next
    End Sub

    Private Shared Function LastUser() As String
        ' Reads the Rifle row's LastUser column directly, because the checks compare its text:
        ' empty while checked out, the employee's full name after check-in.
        Return SysMgr.DBMgr.DA.executeScalar("Select LastUser From Assets Where TagID = '" & Rifle & "'").ToString
    End Function

    <Fact>
    Public Sub CheckOutToQualifiedEmployeeThenCheckInOnNextVisit()
        Dim emp As EmployeeRecord = Setup()
        ' A qualification without its date qualified still counts until it expires.
        SysMgr.DBMgr.DA.ExecuteNonQuery("Update EmployeeQualXRef Set DateQualified = Null Where QualID = 1")
        Using f As New frmCheckInOut
            f.Show()
            f.cboCheckedOutFor.SelectedItem = "Training"
            f.cboLocation.SelectedItem = "Range"
            ' The second Rifle read must not add a second row, so the list is expected to hold one
            ' item.
            Read(Badge, Rifle, Rifle)
            Assert.Equal(1, f.lvAssets.Items.Count)
            f.Close()
        End Using
        Dim a As AssetRecord = SysMgr.DBMgr.GetAssetByTagID(Rifle)
        Assert.Equal("O", a.Disposition)
        Assert.Equal(emp.DB_ID, a.CurrentUserID)
        Assert.Equal("Jane", a.CurrentUser.FirstName)
        Assert.Equal("Training", a.CheckedOutFor)
        Assert.Equal("Range", a.CheckedOutLocation)
        Assert.Equal("Sgt", a.AuthorizedBy)
        Assert.InRange(a.DateCHeckedOut, Now.AddMinutes(-1), Now)
        Assert.Equal("", LastUser())

        Using f As New frmCheckInOut
            f.Show()
            Read(Badge, Rifle)
            Assert.Equal(0, f.lvAssets.Items.Count)
            Assert.Contains("checked in", f.lblStatusMessage.Text)
            f.Close()
        End Using
        a = SysMgr.DBMgr.GetAssetByTagID(Rifle)
        Assert.Equal("I", a.Disposition)
        Assert.InRange(a.DateCheckedIn, Now.AddMinutes(-1), Now)
        Assert.Equal(emp.FullName, LastUser())
        ' One ActionLog row is expected for the checkout and one for the check-in, both under Sgt.
        Assert.Equal(2L, SysMgr.DBMgr.DA.executeScalar("Select Count(*) From ActionLog Where UserID = 'Sgt'"))
    End Sub

    <Fact>
    Public Sub RefusedCheckOutStaysInWithReasonButRadioGoesOut()
        Setup()
        Using f As New frmCheckInOut
            f.Show()
            ' A pistol read with no badge read before it is expected to be refused with a message
            ' mentioning the badge.
            Read(Pistol)
            Assert.Contains("badge", f.lblStatusMessage.Text)
            Read(Badge, Pistol)
            Assert.Contains("Qualification expired on", f.lblStatusMessage.Text)
            Read(Shotgun)
            Assert.Contains("NOT checked out:  Employee does not hold", f.lblStatusMessage.Text)
            ' The radio needs qualification 3, which Jane does not hold, yet it is expected to be
            ' checked out, unlike the shotgun.
            Read(Radio)
            Assert.Equal(1, f.lvAssets.Items.Count)
            f.Close()
        End Using
        Assert.Equal("I", SysMgr.DBMgr.GetAssetByTagID(Pistol).Disposition)
        Assert.Equal("I", SysMgr.DBMgr.GetAssetByTagID(Shotgun).Disposition)
        Assert.Equal("O", SysMgr.DBMgr.GetAssetByTagID(Radio).Disposition)
    End Sub

    <Fact>
    Public Sub InventoryStoresExactlyTheTagsInTheField()
        Setup()
        Directory.CreateDirectory("Com2")
        For Each t In {Rifle, Radio, "E0040100000000FF"}
            ' Each tag file is 64 zero bytes. E0040100000000FF has no asset row, so the list is
            ' expected to label it Unknown.
            File.WriteAllBytes(Path.Combine("Com2", t), New Byte(63) {})
        Next
        Dim saved As DateTime = Now.AddSeconds(-1)
        Using f As New frmInventory
            f.Show()
            WaitFor(Function() f.lvTags.Items.Count >= 3)
            Assert.Equal("Unknown", f.lvTags.Items("E0040100000000FF").SubItems(1).Text)
            f.btnSave.PerformClick()
            f.Close()
        End Using
        Dim master As DataTable = SysMgr.DBMgr.DA.ExecuteQuery("Select InventoryID, InventoriedBy From InventoryMaster").Tables(0)
        Assert.Equal(1, master.Rows.Count)
        Assert.Equal("Sgt", master.Rows(0)(1).ToString)
        Dim id As String = master.Rows(0)(0).ToString
        Dim tags As New List(Of String)
        For Each r As DataRow In SysMgr.DBMgr.DA.ExecuteQuery("Select TagID From InventoryDetail Where InventoryID = '" & id & "' Order By TagID").Tables(0).Rows
            tags.Add(r(0).ToString)
        Next
        Assert.Equal({Rifle, Radio, "E0040100000000FF"}, tags)
        Dim n As Integer
        ' The inventory ID holds its time to the second, so the lower bound drops the milliseconds
        ' of saved. Otherwise an ID stamped in the same second would fall before it.
        Assert.InRange(SysMgr.DecodeInventoryID(id, n), saved.AddMilliseconds(-saved.Millisecond), Now)
    End Sub

    <Fact>
    Public Sub InventoryIDKeepsItsDateInOtherCultures()
        TestEnv.NewWorkFolder()
        Dim Saved As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim n As Integer
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
            ' The first 14 digits are read as yyyyMMddHHmmss whatever the culture: 20240325140506
            ' gives 25 March 2024 14:05:06 even under en-GB's day-first order.
            Assert.Equal(#3/25/2024 2:05:06 PM#, SysMgr.DecodeInventoryID("2024032514050612312345", n))
            ' th-TH uses the Buddhist calendar by default, so an encode and decode under it must
            ' still give back a time within the last minute.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("th-TH")
            Assert.InRange(SysMgr.DecodeInventoryID(SysMgr.EncodeInventoryID(), n), Now.AddMinutes(-1), Now)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Saved
        End Try
    End Sub
End Class
