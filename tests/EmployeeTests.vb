' Employees in Tag Initialization and Create Duplicate Badge: frmEditEmployee and
' frmDuplicateBadge driven through their controls with badges in the S002's field (Com2), and the
' delete frmTagAssociation makes.
Public Class EmployeeTests

    ''' <summary>
    ''' Reads what was written to the badge file named after the tag and decodes it as UTF-8.
    ''' Trailing NUL characters are trimmed, so a badge whose data is padded with zeros still
    ''' compares equal to the employee's TagString.
    ''' </summary>
    Private Shared Function Badge(ByVal TagID As String) As String
        Return Text.Encoding.UTF8.GetString(File.ReadAllBytes(Path.Combine("Com2", TagID))).TrimEnd(Chr(0))
    End Function

    ''' <summary>
    ''' Inserts the employee, then reads the row back by tag. The caller therefore gets the stored
    ''' record, including its DB_ID, rather than the object that was passed in.
    ''' </summary>
    Private Shared Function AddEmployee(ByVal TagID As String) As EmployeeRecord
        Dim Emp As New EmployeeRecord
        Emp.FirstName = "Jane"
        Emp.LastName = "Doe"
        Emp.EmployeeId = "E-77"
        Emp.TagID = TagID
        SysMgr.DBMgr.InsertEmployee(Emp)
        Return SysMgr.DBMgr.GetEmployeeByTagID(TagID)
    End Function

    <Fact>
    Public Sub NewEmployeeIsSavedWithQualificationAndBadge()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        ' An empty file in Com2 named for a tag stands for a blank badge in the reader's field.
        ' The form reads its ID from there.
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0001"), New Byte() {})
        Dim QD As New QualificationDefinition
        QD.Description = "Handgun"
        SysMgr.DBMgr.SaveQualificationDefinition(QD)

        Using f As New frmEditEmployee
            f.Show()
            ' Waits until the form has shown the tag it read. Only then are the fields filled and
            ' the record saved.
            WaitFor(Function() f.lblTagID.Text <> "")
            f.txtFirstName.Text = "Jane"
            f.txtLastName.Text = "Doe"
            f.txtEmployeeID.Text = "E-77"
            f.cboHandGunSerialNumber.Text = "GLK-1"
            f.chkFirearmsInstructor.Checked = True
            ' The list holds only the "Handgun" definition saved above. Checking it is what makes
            ' the qualification count at the end equal 1.
            f.lvQualifications.Items(0).Checked = True
            f.btnSave.PerformClick()
            f.Close()
        End Using

        Dim Emp As EmployeeRecord = SysMgr.DBMgr.GetEmployeeByTagID("E0040100000B0001")
        Assert.Equal("Doe", Emp.LastName)
        Assert.Equal("GLK-1", Emp.HandGunSerialNumber)
        Assert.True(Emp.FirearmsInstructor)
        Assert.Equal(1, SysMgr.DBMgr.GetAllEmployeeQualifications(Emp.DB_ID).Count)
        ' Saving a new employee also writes the employee's TagString onto the badge.
        Assert.Equal(Emp.TagString, Badge("E0040100000B0001"))
    End Sub

    <Fact>
    Public Sub EditChangesTheEmployeeRow()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0002"), New Byte() {})
        Dim Emp As EmployeeRecord = AddEmployee("E0040100000B0002")

        Using f As New frmEditEmployee(Emp)
            f.Show()
            ' The employee already has a tag, so the test waits only for the reader to connect
            ' before editing.
            WaitFor(Function() SysMgr.S002Ctrl.IsConnected)
            f.txtLastName.Text = "Smith"
            f.btnSave.PerformClick()
            f.Close()
        End Using

        Assert.Equal(1, SysMgr.DBMgr.GetAllEmployees.Count)
        Assert.Equal("Smith", SysMgr.DBMgr.GetEmployeeByTagID("E0040100000B0002").LastName)
    End Sub

    <Fact>
    Public Sub EditWithNewBadgeMovesTheEmployeeRowAndQualificationsToIt()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0005"), New Byte() {})
        SysMgr.DBMgr.SaveQualificationDefinition(New QualificationDefinition With {.Description = "Handgun"})
        Dim Emp As EmployeeRecord = AddEmployee("E0040100000B0006")
        SysMgr.DBMgr.SaveEmployeeQualification(Emp.DB_ID, 1, Today, Today, "")

        Using f As New frmEditEmployee(Emp)
            f.Show()
            ' Invokes the private link handler by reflection, as a click on the link would. The
            ' only badge file in Com2 is E0040100000B0005, so the new read can only find that
            ' blank badge and not the employee's current tag.
            GetType(frmEditEmployee).GetMethod("llStartReader_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, New Object() {Nothing, Nothing})
            WaitFor(Function() f.lblTagID.Text = "E0040100000B0005")
            f.btnSave.PerformClick()
            f.Close()
        End Using

        ' The count stays at 1, so the row was moved to the new tag rather than copied. Its one
        ' qualification follows it.
        Assert.Equal(1, SysMgr.DBMgr.GetAllEmployees.Count)
        Emp = SysMgr.DBMgr.GetEmployeeByTagID("E0040100000B0005")
        Assert.Equal(1, SysMgr.DBMgr.GetAllEmployeeQualifications(Emp.DB_ID).Count)
        Assert.Equal(Emp.TagString, Badge("E0040100000B0005"))
    End Sub

    <Fact>
    Public Sub NewEmployeeKeepsRefusingABadgeInUse()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0007"), New Byte() {})
        AddEmployee("E0040100000B0007")

        Using f As New frmEditEmployee
            f.Show()
            ' Waits for the first status message, then half a second more. This shows that the
            ' refusal is still displayed and has not been replaced by a later read of the same
            ' badge.
            WaitFor(Function() f.lblStatusMessage.Text <> "")
            Dim Later As DateTime = Now.AddMilliseconds(500)
            WaitFor(Function() Now > Later)
            Assert.Equal("This tag is already in use.  Please use a different tag", f.lblStatusMessage.Text)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeleteByDBIDRemovesTheEmployeeAndRecordsItForTheSync()
        TestEnv.NewWorkFolder()
        Dim Emp As EmployeeRecord = AddEmployee("E0040100000B0003")
        SysMgr.DBMgr.SaveEmployeeQualification(Emp.DB_ID, 1, Today, Today, "")
        AddEmployee("E0040100000B0005") ' a newer employee, whose ID must not be recorded

        Assert.True(SysMgr.DBMgr.DeleteEmployeeById(Emp.DB_ID))

        Assert.False(SysMgr.DBMgr.EmployeeExists("E0040100000B0003"))
        Assert.Equal(0, SysMgr.DBMgr.DA.ExecuteQuery("Select * from EmployeeQualXRef").Tables(0).Rows.Count)
        ' Ordering by _ID gives the order in which the deletion recorded its rows. The
        ' qualification cross-references come first, keyed by the employee's DB_ID, and then the
        ' employee, keyed by its tag.
        Dim Rows As DataRowCollection = SysMgr.DBMgr.DA.ExecuteQuery("Select ItemTable, ItemID from DeletedMobily Order By _ID").Tables(0).Rows
        Assert.Equal("EmployeeQualXRef " & Emp.DB_ID, Rows(0)(0) & " " & Rows(0)(1))
        Assert.Equal("Employees E0040100000B0003", Rows(1)(0) & " " & Rows(1)(1))
    End Sub

    <Fact>
    Public Sub DuplicateBadgeMovesTheEmployeeToTheBlankBadge()
        TestEnv.NewWorkFolder()
        Directory.CreateDirectory("Com2")
        ' The current badge is in the field too, after the blank one, and must be refused.
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0004"), New Byte() {})
        File.WriteAllBytes(Path.Combine("Com2", "E0040100000B0009"), New Byte() {})
        AddEmployee("E0040100000B0009")

        Using f As New frmDuplicateBadge
            f.Show()
            ' Index 0 is the only employee, the one on badge E0040100000B0009.
            f.cboEmployees.SelectedIndex = 0
            ' A new tag appears only once the blank badge E0040100000B0004 is read. The employee's
            ' current badge, also in the field, is not taken.
            WaitFor(Function() f.lblNewTagID.Text <> "")
            f.btnCreate.PerformClick()
            f.Close()
        End Using

        ' The old tag no longer exists, so the row was moved to the blank badge and not
        ' duplicated.
        Assert.False(SysMgr.DBMgr.EmployeeExists("E0040100000B0009"))
        Dim Emp As EmployeeRecord = SysMgr.DBMgr.GetEmployeeByTagID("E0040100000B0004")
        Assert.Equal(Emp.TagString, Badge("E0040100000B0004"))
    End Sub
End Class
