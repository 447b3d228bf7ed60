' Assets in Tag Initialization: frmEditAsset, frmTagAssociation and frmReadTag driven through
' their controls with the S002 field Com2, SystemManager.SaveAsset, and the L400 paths of
' SystemManager with the field 127.0.0.1.
Public Class AssetsTests
    Private Const Tag1 As String = "E004010012345678"
    Private Const Tag2 As String = "E004010000000002"

    ''' <summary>
    ''' Writes one tag into a reader's field: a folder named Field under the current folder, holding
    ''' a file named TagID. The file is always 128 bytes, the UTF-8 text from offset 0 and zeros
    ''' after it. Text longer than 128 bytes makes CopyTo throw. TagID must be 16 hex digits, or the
    ''' field will not take the file for a tag.
    ''' </summary>
    Private Shared Sub PutTag(ByVal Field As String, ByVal TagID As String, ByVal Data As String)
        Dim bytes(127) As Byte
        System.Text.Encoding.UTF8.GetBytes(Data).CopyTo(bytes, 0)
        Directory.CreateDirectory(Field)
        File.WriteAllBytes(Path.Combine(Field, TagID), bytes)
    End Sub

    ''' <summary>
    ''' Gives back the text a PutTag or a reader write left on the tag. The trailing NULs are
    ''' trimmed because PutTag pads the file with zeros, so "R-1" followed by zeros reads as "R-1".
    ''' </summary>
    Private Shared Function TagText(ByVal Field As String, ByVal TagID As String) As String
        Return System.Text.Encoding.UTF8.GetString(File.ReadAllBytes(Path.Combine(Field, TagID))).TrimEnd(Chr(0))
    End Function

    ''' <summary>
    ''' An asset row as New Asset saves one, with its record written on the tag in the S002 field.
    ''' </summary>
    Private Shared Function SeedAsset(ByVal TagID As String, ByVal Serial As String) As AssetRecord
        Dim rec As New AssetRecord
        rec.TagID = TagID : rec.SerialNumber = Serial : rec.Type = "Rifle"
        rec.CleaningDate = Today : rec.TestFireDate = Today : rec.InspectionDate = Today : rec.DateCheckedIn = Today
        ' The row is read back before the tag is written, so the tag holds the TagString of the
        ' stored row rather than of the unsaved record.
        Assert.True(SysMgr.DBMgr.InsertAssRec(rec, ""))
        rec = SysMgr.DBMgr.GetAssetByTagID(TagID)
        PutTag("Com2", TagID, rec.TagString)
        Return rec
    End Function

    <Fact>
    Public Sub NewAssetReadsBlankTagSavesRowQualificationAndTag()
        TestEnv.NewWorkFolder()
        SysMgr.DBMgr.InsertAssetType("Baton", 0)
        SysMgr.AssetTypes = SysMgr.DBMgr.GetAllAssetTypes()
        Dim qual As New QualificationDefinition
        qual.Description = "Baton Qual"
        SysMgr.DBMgr.SaveQualificationDefinition(qual)
        ' A blank tag (128 zero bytes) in the S002 field Com2 is what the new-asset form is
        ' expected to pick up.
        PutTag("Com2", Tag1, "")
        Using f As New frmEditAsset
            f.Show()
            ' The tag ID appears only once the form's reader has read the tag, so the test waits
            ' on the label instead of a fixed delay.
            WaitFor(Function() f.lblTagID.Text = Tag1)
            f.txtSerialNumber.Text = "B-7"
            f.cboAssetType.SelectedItem = "Baton"
            ' Baton was added with 0 as its second argument. For that type the cleaning date
            ' picker is expected to be off, and the saved CleaningDate is expected to be
            ' #12/31/2200#.
            Assert.False(f.dtpCleaningDate.Enabled)
            ' Baton Qual is the only qualification defined, so item 0 is that one. The check below
            ' expects exactly one qualification linked to the asset.
            f.lvQualifications.Items(0).Checked = True
            f.btnSave.PerformClick()
            f.Close()
        End Using
        Dim rec As AssetRecord = SysMgr.DBMgr.GetAssetByTagID(Tag1)
        Assert.Equal("B-7", rec.SerialNumber)
        Assert.Equal(#12/31/2200#, rec.CleaningDate)
        Assert.Equal(1, SysMgr.DBMgr.GetAssetQualifications(rec.AssetID).Count)
        Assert.Equal(rec.TagString, TagText("Com2", Tag1))
    End Sub

    <Fact>
    Public Sub NewAssetShowsRowOfTagInUseAndKeepsRefusingIt()
        TestEnv.NewWorkFolder()
        SeedAsset(Tag1, "R-1")
        Using f As New frmEditAsset
            f.Show()
            WaitFor(Function() f.lblTagID.Text = Tag1)
            ' Later reads of the same tag keep the message.
            Dim Later As Date = Now.AddSeconds(0.5)
            ' The wait spans at least half a second of further reads of the same tag. The
            ' assertions then show that the in-use message and the existing row's serial survive
            ' repeated reads.
            WaitFor(Function() Now > Later)
            Assert.Equal("R-1", f.txtSerialNumber.Text)
            Assert.Equal("This tag is already in use.  Please use a different tag", f.lblStatusMessage.Text)
            ' Save does not make the refused tag's asset over.
            f.txtSerialNumber.Text = "N-1"
            WithoutMessageBoxes(AddressOf f.btnSave.PerformClick)
            f.Close()
        End Using
        Assert.Equal("R-1", SysMgr.DBMgr.GetAssetByTagID(Tag1).SerialNumber)
        Assert.Single(SysMgr.DBMgr.GetAllAssets())
        ' The serial is the first field of the tag text and is followed by Chr(3). The tag still
        ' starting with "R-1" shows that the refused save wrote nothing to it.
        Assert.StartsWith("R-1" & Chr(3), TagText("Com2", Tag1))
    End Sub

    <Fact>
    Public Sub EditAssetSavesRowAndRewritesTag()
        TestEnv.NewWorkFolder()
        Dim rec As AssetRecord = SeedAsset(Tag1, "R-1")
        Using f As New frmEditAsset(rec)
            f.Show()
            ' An existing record already carries its tag, so the form gives no tag label to wait
            ' on; the test waits for the S002 reader to connect instead.
            WaitFor(Function() SysMgr.S002Ctrl.IsConnected)
            Assert.Equal("R-1", f.txtSerialNumber.Text)
            f.txtSerialNumber.Text = "R-2"
            f.btnSave.PerformClick()
            f.Close()
        End Using
        Assert.Equal("R-2", SysMgr.DBMgr.GetAssetByTagID(Tag1).SerialNumber)
        Assert.StartsWith("R-2" & Chr(3), TagText("Com2", Tag1))
    End Sub

    <Fact>
    Public Sub EditAssetTakesNewBlankTagReadAfterReaderRestart()
        TestEnv.NewWorkFolder()
        Dim rec As AssetRecord = SeedAsset(Tag1, "R-1")
        ' Tag1's file is removed and a blank Tag2 is added, so the restarted reader can only find
        ' Tag2.
        File.Delete(Path.Combine("Com2", Tag1))
        PutTag("Com2", Tag2, "")
        Using f As New frmEditAsset(rec)
            f.Show()
            WaitFor(Function() SysMgr.S002Ctrl.IsConnected)
            ' A LinkLabel has no PerformClick, so the protected OnLinkClicked is invoked through
            ' reflection to raise LinkClicked, as a click on the start-reader link would. Nothing
            ' stands in for the link.
            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.llStartReader, New Object() {New LinkLabelLinkClickedEventArgs(Nothing)})
            WaitFor(Function() f.lblTagID.Text = Tag2)
            f.txtSerialNumber.Text = "R-1"
            f.cboAssetType.Text = "Rifle"
            WithoutMessageBoxes(AddressOf f.btnSave.PerformClick)
            f.Close()
        End Using
        ' The asset keeps its AssetID but moves to Tag2. No row is left under Tag1, and Tag2 gets
        ' the record's text.
        Assert.Equal(rec.AssetID, SysMgr.DBMgr.GetAssetByTagID(Tag2).AssetID)
        Assert.False(SysMgr.DBMgr.AssetExists(Tag1))
        Assert.StartsWith("R-1" & Chr(3), TagText("Com2", Tag2))
    End Sub

    <Fact>
    Public Sub AssetListSortsByColumnBothWaysAndDeletesSelectedRow()
        TestEnv.NewWorkFolder()
        For Each serial As String In New String() {"B", "C", "A"}
            ' The tag IDs end in AB, AC and AA, with serials B, C and A. The rows therefore start
            ' out of serial order.
            SeedAsset("E0040100000000A" & serial, serial)
        Next
        Dim ColumnClick As Reflection.MethodInfo = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using f As New frmTagAssociation
            f.Show()
            Dim Serials As Func(Of String) = Function()
                                                 Dim s As String = ""
                                                 For Each i As ListViewItem In f.lvAssets.Items
                                                     s &= i.SubItems(1).Text
                                                 Next
                                                 Return s
                                             End Function
            ' Column 1 holds the serial. The first click sorts it ascending (ABC), and a second
            ' click on the same column reverses it (CBA).
            ColumnClick.Invoke(f.lvAssets, New Object() {New ColumnClickEventArgs(1)})
            Assert.Equal("ABC", Serials())
            ColumnClick.Invoke(f.lvAssets, New Object() {New ColumnClickEventArgs(1)})
            Assert.Equal("CBA", Serials())
            ' After the descending sort, row 0 is serial C with tag E0040100000000AC. Deleting it
            ' leaves BA, and the database no longer has that tag.
            f.lvAssets.Items(0).Selected = True
            f.btnDeleteAsset.PerformClick()
            Assert.Equal("BA", Serials())
            Assert.False(SysMgr.DBMgr.AssetExists("E0040100000000AC"))
        End Using
    End Sub

    <Fact>
    Public Sub ReadTagShowsBadgeBesideEmployeeRowAndOnlyRealMismatch()
        TestEnv.NewWorkFolder()
        Dim emp As New EmployeeRecord
        emp.FirstName = "Jane" : emp.LastName = "Doe" : emp.TagID = Tag2 : emp.EmployeeId = "E-42"
        SysMgr.DBMgr.InsertEmployee(emp)
        emp = SysMgr.DBMgr.GetEmployeeByTagID(Tag2)
        emp.HandGunSerialNumber = "HG-1"
        SysMgr.DBMgr.UpdateEmployee(emp)
        ' Only the in-memory record is changed to E-41 after the update, so the badge differs from
        ' the stored row (E-42) in the employee ID alone. The handgun serial HG-1 is in both, so
        ' no handgun line is expected.
        emp.EmployeeId = "E-41"
        PutTag("Com2", Tag2, emp.TagString)
        Using f As New frmReadTag
            f.Show()
            WaitFor(Function() f.rtbDB.Text <> "")
            ' The tag box shows all 128 bytes of the file, so its trailing NULs are trimmed before
            ' comparing.
            Assert.Equal(emp.TagString, f.rtbTag.Text.TrimEnd(Chr(0)))
            Assert.Contains("Employee ID:  E-42", f.rtbDB.Text)
            Assert.Contains("does not match what is on the employee badge:  E-41", f.rtbDB.Text)
            Assert.DoesNotContain("Handgun", f.rtbDB.Text)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SaveAssetInsertsNewTagAndUpdatesExistingOne()
        TestEnv.NewWorkFolder()
        Dim rec As New AssetRecord
        ' The 15 hours added to today are expected back in the stored DateCheckedIn. This checks
        ' that the time of day is kept, not just the date.
        rec.TagID = Tag1 : rec.SerialNumber = "S-1" : rec.Type = "Rifle" : rec.DateCheckedIn = Today.AddHours(15)
        Assert.True(SysMgr.SaveAsset(rec, ""))
        rec = SysMgr.DBMgr.GetAssetByTagID(Tag1)
        Assert.Equal(15, rec.DateCheckedIn.Hour)
        ' As a record read from a tag: no last or current user.
        rec.SerialNumber = "S-2" : rec.LastUser = Nothing : rec.CurrentUser = Nothing
        ' The second save of the same TagID updates the existing row rather than adding one, as
        ' the single row and new serial below show.
        Assert.True(SysMgr.SaveAsset(rec, ""))
        Assert.Equal(1, SysMgr.DBMgr.GetAllAssets().Count)
        Assert.Equal("S-2", SysMgr.DBMgr.GetAssetByTagID(Tag1).SerialNumber)
    End Sub

    <Fact>
    Public Sub L400ReadsAndWritesTagsByTheirIDs()
        TestEnv.NewWorkFolder()
        PutTag("127.0.0.1", Tag1, "")
        Dim Seen As New List(Of ULong)
        ' TagRead may be raised off the test's thread, so Seen is only touched under its own lock,
        ' here and in SyncLockedContains.
        AddHandler SysMgr.TagRead, Sub(TID)
                                       SyncLock Seen
                                           Seen.Add(TID)
                                       End SyncLock
                                   End Sub
        SysMgr.Reader_Type = SystemManager.ReaderType.L400
        SysMgr.L400Ctrl = New L400Controller("127.0.0.1", New NorthernApex.RFID.TagSys.RFConfiguration(NorthernApex.RFID.TagSys.L400.TagType.All, 1, 1, 1000))
        SysMgr.L400Ctrl.Start()
        Try
            WaitFor(Function() SysMgr.L400Ctrl.IsConnected)
            Dim ID As ULong = SysMgr.GetTagID()
            ' X16 formats the UID as 16 uppercase hex digits, the same form as the tag file's
            ' name. E004010012345678 in the file therefore compares equal.
            Assert.Equal(Tag1, ID.ToString("X16"))
            ' Tag2 is added only after the first read. Seeing it through TagRead after
            ' EnableRFIDReader shows the reader is polling again.
            PutTag("127.0.0.1", Tag2, "")
            SysMgr.EnableRFIDReader()
            WaitFor(Function() SyncLockedContains(Seen, Convert.ToUInt64(Tag2, 16)))
            Dim rec As New AssetRecord
            rec.SerialNumber = "L-1" : rec.AssetID = 7 : rec.CleaningDate = Today
            ' Writing to Tag1's file and reading it back both as raw text and through ReadAssetTag
            ' shows the same bytes travel both ways by UID.
            Assert.True(SysMgr.WriteTagData(rec.TagString, 4, ID, False))
            Assert.Equal(rec.TagString, TagText("127.0.0.1", Tag1))
            Assert.Equal(rec.TagString, SysMgr.ReadTagData(ID).TrimEnd(Chr(0)))
            Dim back As AssetRecord = SysMgr.ReadAssetTag(ID)
            Assert.Equal("L-1", back.SerialNumber)
            Assert.Equal(Today, back.CleaningDate)
            ' An E005 tag is written from block 3, where its reads start.
            Dim E005 As ULong = Convert.ToUInt64("E005010000000005", 16)
            ' The E005 tag file must exist before the write, because the field only writes tags
            ' already present.
            PutTag("127.0.0.1", E005.ToString("X16"), "")
            Assert.True(SysMgr.WriteTagData(rec.TagString, 4, E005, False))
            Assert.Equal("L-1", SysMgr.ReadAssetTag(E005).SerialNumber)
        Finally
            SysMgr.L400Ctrl.Shutdown()
        End Try
    End Sub

    <Fact>
    Public Sub S002ReadsKeepTagIDAndNameAndE007WriteNeedsTheReader()
        TestEnv.NewWorkFolder()
        SeedAsset(Tag1, "R-1")
        Dim emp As New EmployeeRecord With {.FirstName = "Jane", .LastName = "Doe", .Shift = "Day", .FirearmsInstructor = True}
        PutTag("Com2", Tag2, emp.TagString)
        SysMgr.Reader_Type = SystemManager.ReaderType.S002
        SysMgr.S002Ctrl = New S002Controller("Com2")
        ' Not started yet: an E007 tag's write timings cannot be set, so nothing is written.
        Assert.False(SysMgr.WriteTagData("R-1", 4, Convert.ToUInt64("E007010000000007", 16), False))
        SysMgr.S002Ctrl.Start()
        Try
            WaitFor(Function() SysMgr.S002Ctrl.IsConnected)
            Assert.Equal(Tag1, SysMgr.ReadAssetTag(Convert.ToUInt64(Tag1, 16)).TagID)
            Dim back As EmployeeRecord = SysMgr.ReadEmployeeBadge(Convert.ToUInt64(Tag2, 16))
            Assert.Equal("Jane Doe - Day (FAI)", back.FullName)
            Assert.Equal(emp.TagString, back.TagString)
        Finally
            SysMgr.S002Ctrl.Shutdown()
        End Try
        ' Readers are detached with Nothing.
        SysMgr.S002Ctrl = Nothing
        SysMgr.L400Ctrl = New L400Controller()
        SysMgr.L400Ctrl = Nothing
    End Sub

    ''' <summary>
    ''' Takes the same lock as the TagRead handler, so WaitFor can poll the list while the reader
    ''' thread adds to it.
    ''' </summary>
    Private Shared Function SyncLockedContains(ByVal Seen As List(Of ULong), ByVal ID As ULong) As Boolean
        SyncLock Seen
            Return Seen.Contains(ID)
        End SyncLock
    End Function
End Class
