' Lets the user create a new asset record or edit an existing one and bind it to an RFID tag. On
' load it starts an L400 or S002 reader controller chosen from settings and subscribes to
' SysMgr.TagRead. Reader status events and tag reads arrive off the UI thread, so they are
' re-posted to it with BeginInvoke before they touch controls. A tag read fills the form from the
' database or clears it for a new asset. Save inserts or updates the record through SysMgr.DBMgr,
' stores the checked qualifications, then writes the record's data to the tag held in LastTagUint.
' Closing unsubscribes and shuts the controller down.
Imports NorthernApex
Imports NapexCommon
Imports NorthernApex.Logger
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports NorthernApex.RFID.TagSys.S002

Public Class frmEditAsset
    ''' <summary>
    ''' Set on the first FormClosing pass, because that pass calls Me.Close again and the second
    ''' pass must do nothing.
    ''' </summary>
    Private booIsClosing As Boolean
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, flipped between 0 and 1 by each flasher tick.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}
    Private CurrentAsset As AssetRecord
    Private CurrentEmployee As EmployeeRecord
    Private StartRF As Boolean
    ''' <summary>
    ''' Hex string of the last tag handled, compared against each new read so a tag sitting in the
    ''' field is processed only once.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Numeric ID of the last tag read; Save writes to this tag, and zero makes Save ask
    ''' SysMgr.GetTagID instead.
    ''' </summary>
    Private LastTagUint As ULong
    Private EditOnly As Boolean

    ''' <summary>
    ''' Stays True until Load finishes, so the asset-type handler leaves the date pickers and
    ''' checkboxes alone while Load sets cboAssetType.Text; if Load throws, it never clears.
    ''' </summary>
    Dim FormIsLoading As Boolean = True

    ''' <summary>
    ''' StartRF stays False here, so Load titles the form "Edit Asset" and does not enable the
    ''' reader; no asset fields are filled because CurrentAsset is Nothing.
    ''' </summary>
    Public Sub New(ByVal EmpRec As EmployeeRecord)
        InitializeComponent()
        CurrentEmployee = EmpRec
        EditOnly = True
    End Sub

    ''' <summary>
    ''' Load copies this record's fields and its checked qualifications into the controls, and Save
    ''' updates it instead of inserting while its AssetID is nonzero.
    ''' </summary>
    Public Sub New(ByVal AssRec As AssetRecord)
        InitializeComponent()
        CurrentAsset = AssRec
        EditOnly = True
    End Sub

    ''' <summary>
    ''' StartRF makes Load enable the reader at once and title the form "New Asset"; CurrentAsset
    ''' stays Nothing until a tag that is already in the database is read.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        StartRF = True
    End Sub
    ''' <summary>
    ''' Runs twice, because the Me.Close below raises FormClosing again; only the first pass
    ''' detaches the tag handler and shuts down the controller that StartUpSystem placed on SysMgr.
    ''' </summary>
    Private Sub frmEditAsset_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not booIsClosing Then
            booIsClosing = True
            RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    If SysMgr.L400Ctrl IsNot Nothing Then SysMgr.L400Ctrl.Shutdown()
                Case SystemManager.ReaderType.S002
                    If SysMgr.S002Ctrl IsNot Nothing Then SysMgr.S002Ctrl.Shutdown()
            End Select
            Me.Close()
        End If


    End Sub

    ''' <summary>
    ''' Order matters: the controller must exist before tag reads are wired, asset types must be in
    ''' the combo before its Text is set, and qualification items must exist before they can be
    ''' checked.
    ''' </summary>
    Private Sub frmEditAsset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            StartUpSystem()

            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            If StartRF = True Then
                SysMgr.EnableRFIDReader()
                Me.Text = "New Asset"
            Else
                Me.Text = "Edit Asset"
            End If


            LoadAssetTypes()
            LoadQualifications()
            ' Only the constructor taking an AssetRecord sets CurrentAsset before Load runs.
            If Not CurrentAsset Is Nothing Then
                Me.txtSerialNumber.Text = CurrentAsset.SerialNumber
                Me.cboAssetType.Text = CurrentAsset.Type
                Me.lblTagID.Text = CurrentAsset.TagID


                Me.dtpCleaningDate.Value = CurrentAsset.CleaningDate
                Me.dtpTestFireDate.Value = CurrentAsset.TestFireDate
                Me.dtpInspectionDate.Value = CurrentAsset.InspectionDate
                Me.txtMiscNotes.Text = CurrentAsset.Misc

                Me.txtShift.Text = CurrentAsset.Shift
                ' Qualifications are fetched fresh from the database rather than trusting whatever
                ' the passed record held.
                CurrentAsset.Qualifications = SysMgr.DBMgr.GetAssetQualifications(CurrentAsset.AssetID)
                If Not CurrentAsset.Qualifications Is Nothing Then
                    For Each AQ As AssetQualification In CurrentAsset.Qualifications
                        ' Each list item's Tag holds the QualID stored by LoadQualifications, so a
                        ' match means the asset has that qualification.
                        For Each LLI As ListViewItem In Me.lvQualifications.Items
                            If AQ.QualID = LLI.Tag Then
                                LLI.Checked = True
                            End If
                        Next
                    Next
                End If
            End If

            Me.FormIsLoading = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One unchecked item per qualification definition, with the QualID kept in Tag for Load and
    ''' Save to match on; a failure is logged and leaves the list partly filled.
    ''' </summary>
    Private Sub LoadQualifications()
        Dim LI As ListViewItem = Nothing
        Try

            For Each AQ As QualificationDefinition In SysMgr.DBMgr.GetAllQualificationDefinitions
                LI = New ListViewItem(AQ.Description)
                LI.Tag = AQ.QualID
                Me.lvQualifications.Items.Add(LI)
            Next
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR, "Error Loading Qualifications in edit Asset screen:  {0}", Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Items are cleared first, so a repeated call does not duplicate asset types.
    ''' </summary>
    Private Sub LoadAssetTypes()
        Try
            Me.cboAssetType.Items.Clear()
            For Each AS_Type As String In SysMgr.AssetTypes
                Me.cboAssetType.Items.Add(AS_Type)
            Next
        Catch Ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR, "Error Loading Asset Types in edit Asset screen:  {0}", Utilities.getFullErrorMessage(Ex))
        End Try
    End Sub
#Region "RFID Startup"
    ''' <summary>
    ''' Any setting other than "S002" or "L400" falls back to S002. The controller is stored both
    ''' here and on SysMgr, which FormClosing uses for Shutdown. Errors are shown in a message box
    ''' and Load carries on without a reader.
    ''' </summary>
    Private Sub StartUpSystem()
        Dim rConfig As RFConfiguration
        Try
            'Start the l400 reader (if the LLRP service is running)

            Select Case My.Settings.ReaderType
                Case "S002"
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case "L400"
                    SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    rConfig = New RFConfiguration(L400.TagType.EPC_Class1_Gen_2, 1, 1, My.Settings.CheckOutWindowAntennaPower)
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rConfig)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    ' Subscribed before Start so that status changes raised during startup reach
                    ' the status strip.
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl
                Case SystemManager.ReaderType.S002
                    ' When no COM port is configured, "Com3" is used.
                    If Not My.Settings.S002ComPort Is Nothing Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' Shows "On-Line" right away instead of waiting for the controller's first
                    ' status event.
                    UpdateS002State(S002.S002Control.ReaderTask.ON_LINE)
                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub
#Region "L400 State Management Shite"
    ''' <summary>
    ''' Turns off flashing for every status except scanning, then sets the strip's text and colors.
    ''' Stopping the flash resets the back color to LimeGreen, and the second Select then overrides
    ''' it. Unlisted values show their number, e.g. status 7 shows "? 7 ?" on red.
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400.L400Control.ReaderTask)

        Select Case Status
            Case L400.L400Control.ReaderTask.SCANNING_TAGS
            Case Else
                FlashRFIDScanning(False)
        End Select

        Select Case Status
            Case L400.L400Control.ReaderTask.SCANNING_TAGS
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case L400.L400Control.ReaderTask.ERROR
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
            Case L400.L400Control.ReaderTask.GETTING_STATUS
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case L400.L400Control.ReaderTask.ON_LINE
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case L400.L400Control.ReaderTask.STARTING_UP
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.Yellow
            Case L400.L400Control.ReaderTask.STOPPED
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
            Case Else
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        ' Started last so the flasher, not the static LimeGreen above, controls the back color
        ' while scanning.
        If Status = L400.L400Control.ReaderTask.SCANNING_TAGS Then
            FlashRFIDScanning(True)
        End If

    End Sub

    ''' <summary>
    ''' Status events may be raised on a reader thread. BeginInvoke queues the same call with the
    ''' same arguments on the UI thread and returns without waiting. Exceptions are only logged at
    ''' DEBUG level.
    ''' </summary>
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
            Else
                UpdateL400State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub
#End Region
#Region "s002 state management stuff"
    ''' <summary>
    ''' Same display rules as UpdateL400State, applied to the S002 status values.
    ''' </summary>
    Private Sub UpdateS002State(ByVal Status As S002.S002Control.ReaderTask)

        Select Case Status
            Case S002.S002Control.ReaderTask.SCANNING_TAGS
            Case Else
                FlashRFIDScanning(False)
        End Select

        Select Case Status
            Case S002.S002Control.ReaderTask.SCANNING_TAGS
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case S002.S002Control.ReaderTask.ERROR
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
            Case S002.S002Control.ReaderTask.GETTING_STATUS
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case S002.S002Control.ReaderTask.ON_LINE
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.LimeGreen
            Case S002.S002Control.ReaderTask.STARTING_UP
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Color.Black
                Me.tsslReaderStatus.BackColor = Color.Yellow
            Case S002.S002Control.ReaderTask.STOPPED
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
            Case Else
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        If Status = S002.S002Control.ReaderTask.SCANNING_TAGS Then
            FlashRFIDScanning(True)
        End If
    End Sub

    ''' <summary>
    ''' Re-posts itself to the UI thread the same way as the L400 handler before updating the strip.
    ''' </summary>
    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
            Else
                UpdateS002State(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' XOR with 1 turns 0 into 1 and 1 into 0, so the strip alternates between LimeGreen and
    ''' LightGreen on every tick.
    ''' </summary>
    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    ''' <summary>
    ''' Turning it on resets the index to 0, so the first tick shows LightGreen, and sets 500 ms
    ''' ticks; turning it off leaves the strip at LimeGreen.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State = True Then

            mScanFlashState = 0
            Me.tmrScanFlasher.Interval = 500
            Me.tmrScanFlasher.Enabled = True
        Else
            Me.tmrScanFlasher.Enabled = False
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region
#Region "Tag Read Stuff"
    ''' <summary>
    ''' SysMgr raises TagRead off the UI thread; this re-posts the read so HandleTagRead always runs
    ''' on the UI thread.
    ''' </summary>
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A tag ID that is new to the database clears the form for a new asset and stops the reader. A
    ''' known tag whose data can be read from the tag is compared with its database record and
    ''' refused. A known tag that yields no tag data becomes CurrentAsset, and the reader stops.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong)
        Dim TagString As String = ""
        Dim fulltagData As String = ""
        Dim FoundRecord As AssetRecord = Nothing
        Dim TagRecord As AssetRecord = Nothing
        ' Stored before any check, so Save targets this tag even when the read is later ignored.
        LastTagUint = TagID
        Try
            ' Sixteen uppercase hex digits with zero padding; for example, 255 becomes
            ' "00000000000000FF", the same form used for database lookups and lblTagID.
            TagString = TagID.ToString("X16")

            ' A tag ID of zero counts as no tag.
            If TagID < 1 Then
                LastTagID = TagType.None
                Exit Sub
            End If

            ' Repeated reads of the same tag only update the message. They do not reload the
            ' fields or overwrite the user's edits. A tag in use keeps its "already in use" message.
            If TagString = LastTagID Then
                If Not SysMgr.DBMgr.AssetExists(TagString) Then Me.lblStatusMessage.Text = "Duplicate Tag"
                Exit Sub
            Else
                LastTagID = TagString
            End If


            Me.lblTagID.Text = TagString
            Me.lblStatusMessage.Text = "Found Tag"
            If SysMgr.DBMgr.AssetExists(TagString) Then   'If Asset Exists
                FoundRecord = SysMgr.DBMgr.GetAssetByTagID(TagString)
                ' The record decoded from the tag's own memory, used below to compare with the
                ' database copy.
                TagRecord = SysMgr.ReadAssetTag(TagID)

                If Not FoundRecord Is Nothing Then
                    'populate edit boxes
                    Me.txtSerialNumber.Text = FoundRecord.SerialNumber
                    Me.cboAssetType.Text = FoundRecord.Type


                    ' Inspection date and shift are not loaded here, so they keep whatever the
                    ' form already shows.
                    Me.dtpCleaningDate.Value = FoundRecord.CleaningDate
                    Me.dtpTestFireDate.Value = FoundRecord.TestFireDate
                    Me.txtMiscNotes.Text = FoundRecord.Misc


                End If

                Dim strDescription As String = ""


                If Not TagRecord Is Nothing Then

                    If TagRecord.SerialNumber <> FoundRecord.SerialNumber Then
                        strDescription = "Tag serial number (" & TagRecord.SerialNumber & ") does not match database serial number " & FoundRecord.SerialNumber & vbCrLf
                    End If

                    ' The database dates are cut to their date part, so a time of day stored in
                    ' the database does not cause a mismatch.
                    If TagRecord.CleaningDate <> FoundRecord.CleaningDate.Date Then
                        strDescription = strDescription & "Tag cleaning date (" & TagRecord.CleaningDate.ToShortDateString & ") does not match database cleaning date " & FoundRecord.CleaningDate.ToShortDateString & vbCrLf
                    End If

                    If TagRecord.TestFireDate <> FoundRecord.TestFireDate.Date Then
                        strDescription = strDescription & "Tag Test Fire Date (" & TagRecord.TestFireDate & ") does not match database Test Fire date of " & FoundRecord.TestFireDate.ToShortDateString
                    End If

                    ' All mismatches found are shown in a single message box, one per line.
                    If strDescription <> "" Then
                        MsgBox(strDescription)
                    End If

                    Me.lblStatusMessage.Text = "This tag is already in use.  Please use a different tag"

                    ' Leaving here skips DisableRFIDReader, so the reader keeps scanning for
                    ' another tag, and the form keeps the record it had.
                    Exit Sub
                End If

                ' Reached only when the tag's own data could not be read, so the database record
                ' becomes the one Save updates.
                CurrentAsset = FoundRecord

            Else
                ' ClearFields also blanks lblTagID, so the tag string is put back just after.
                ClearFields()
                Me.lblTagID.Text = TagString
            End If

            '***** This acts as a killswitch for the reader
            SysMgr.DisableRFIDReader()

            ' A fresh record carrying only the tag ID; Save assigns SysMgr.CurrentAsset again
            ' before it writes any fields.
            SysMgr.CurrentAsset = New AssetRecord
            SysMgr.CurrentAsset.TagID = TagString

        Catch ex As Exception
            ' Errors are logged at DEBUG level and nothing is shown to the user.
            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Error in HandleTagRead {0}", ex.Message)


        End Try
    End Sub

    ''' <summary>
    ''' Order of steps: pick the record to save, require an asset type, copy the controls into it,
    ''' insert or update it, settle its AssetID, save its qualifications, then write its data to the
    ''' tag. The form closes after the qualification and tag-write steps, whatever their result.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim m_ErrMsg As String = ""
        Dim fulltagdata As String = ""
        Dim SaveSuccess As Boolean = False
        Try

            If Not Me.CurrentAsset Is Nothing Then
                ' A changed tag on an existing asset is refused only when that tag already belongs
                ' to an asset in the database.
                If Me.CurrentAsset.TagID <> Me.lblTagID.Text Then
                    If SysMgr.DBMgr.AssetExists(Me.lblTagID.Text) Then
                        MsgBox("Can't save -  This tag already exists")
                        Exit Sub
                    End If
                Else
                    SysMgr.CurrentAsset = Me.CurrentAsset
                End If
                SysMgr.CurrentAsset = Me.CurrentAsset
            ElseIf SysMgr.DBMgr.AssetExists(Me.lblTagID.Text) Then
                ' A new asset may not take a tag that another asset holds.
                MsgBox("Can't save -  This tag already exists")
                Exit Sub
            Else
                SysMgr.CurrentAsset = New AssetRecord
            End If

            ' The asset type is the only field that must be filled; an empty serial number still
            ' saves.
            If Me.cboAssetType.Text = "" Then
                MsgBox("You must enter an asset type to continue", , "Asset Type Required")
                Me.cboAssetType.Focus()
                Exit Sub

            End If

            SysMgr.CurrentAsset.TagID = Me.lblTagID.Text
            SysMgr.CurrentAsset.SerialNumber = Me.txtSerialNumber.Text
            SysMgr.CurrentAsset.Type = Me.cboAssetType.Text
            ' The check-in time is stamped on every save, whether insert or update.
            SysMgr.CurrentAsset.DateCheckedIn = Now
            SysMgr.CurrentAsset.CleaningDate = Me.dtpCleaningDate.Value
            SysMgr.CurrentAsset.TestFireDate = Me.dtpTestFireDate.Value
            SysMgr.CurrentAsset.Misc = Me.txtMiscNotes.Text

            SysMgr.CurrentAsset.InspectionDate = Me.dtpInspectionDate.Value
            SysMgr.CurrentAsset.Shift = Me.txtShift.Text

            If SysMgr.CurrentAsset Is Nothing Then
                MsgBox("There is nothing to save")
            End If

            If SysMgr.CurrentAsset.SerialNumber = "" Then
            End If

            Dim AID As Integer
            ' An AssetID of zero marks a record never inserted; any other value is updated in
            ' place.
            If SysMgr.CurrentAsset.AssetID = 0 Then
                If Not SysMgr.DBMgr.InsertAssRec(SysMgr.CurrentAsset, m_ErrMsg) Then
                    MsgBox("Something went wrong while saving this asset:  " & m_ErrMsg)
                    Exit Sub
                End If
            Else
                If Not SysMgr.DBMgr.UpdateAsset(SysMgr.CurrentAsset) Then
                    MsgBox("Something went wrong while saving this asset:  " & m_ErrMsg)
                    Exit Sub
                End If

            End If

            ' If the insert left AssetID at zero, the ID is taken from the last asset added and
            ' stored back so the qualifications and tag data use it.
            If SysMgr.CurrentAsset.AssetID > 0 Then
                AID = SysMgr.CurrentAsset.AssetID
            Else

                AID = SysMgr.DBMgr.GetLastAssetIDAdded
                SysMgr.CurrentAsset.AssetID = AID
            End If

            'Save Qualifications
            Dim lstAssetQuals As New List(Of AssetQualification)
            ' Each checked item's Tag is the QualID stored by LoadQualifications, converted to
            ' Integer for the link record.
            For Each LLI As Object In Me.lvQualifications.CheckedItems
                lstAssetQuals.Add(New AssetQualification(AID, CInt(LLI.tag)))
            Next

            If SysMgr.DBMgr.SaveAssetQualifications(AID, lstAssetQuals) Then
                Me.lblStatusMessage.Text = "Make sure tag is in reader field to write data"
                ' The record's TagString is the data written to the tag memory.
                fulltagdata = SysMgr.CurrentAsset.TagString

                ' Zero means no tag was recorded, e.g. after llStartReader reset it, so the ID is
                ' fetched from SysMgr instead.
                If LastTagUint = 0 Then
                    LastTagUint = SysMgr.GetTagID
                End If
                If SysMgr.WriteTagData(fulltagdata, 4, Me.LastTagUint, SaveSuccess) Then

                    Me.lblStatusMessage.Text = "Asset Saved"
                    Me.ClearFields()
                Else
                    Me.lblStatusMessage.Text = "Error saving data to tag"
                    ' A failed write gets exactly one retry, and only when the user answers Yes;
                    ' only a successful retry re-enables the reader.
                    If MsgBox("Data was not saved to tag.  Do you want to try again?  (Make sure the tag is on the reader)", MsgBoxStyle.YesNo, "Try Again?") = MsgBoxResult.Yes Then
                        If SysMgr.WriteTagData(fulltagdata, 4, Me.LastTagUint, SaveSuccess) Then
                            Me.lblStatusMessage.Text = "Asset Saved"
                            Me.ClearFields()
                            SysMgr.EnableRFIDReader()
                        Else
                            MsgBox("Writing tag data failed a second time.")
                        End If
                    End If
                End If
            Else
                MsgBox("Error saving qualifications for Asset.  Check Log for error")
            End If
            Me.Close()
        Catch ex As Exception
            MsgBox("Error during save operation:  " & m_ErrMsg & vbCrLf & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Resets only the serial, type, notes, status and tag label; dates, shift and qualification
    ''' checks keep their values.
    ''' </summary>
    Private Sub ClearFields()
        Me.txtSerialNumber.Text = ""
        Me.cboAssetType.Text = ""
        Me.lblStatusMessage.Text = ""
        Me.lblTagID.Text = ""
        Me.txtMiscNotes.Text = ""
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clearing LastTagUint makes Save fall back to SysMgr.GetTagID unless a new tag is read.
    ''' LastTagID is kept, so the same tag read again counts as a repeat.
    ''' </summary>
    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        LastTagUint = 0UL
        SysMgr.EnableRFIDReader()
    End Sub

    Private Sub cboAssetType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssetType.SelectedIndexChanged
        Dim AT As AssetType = Nothing
        Try

            ' Any type whose name contains "RADIO" in any case, e.g. "Handheld Radio", disables
            ' the three date pickers without changing their checkboxes.
            If Not FormIsLoading Then
                If Me.cboAssetType.Text.ToUpper.Contains("RADIO") Then
                    Me.dtpCleaningDate.Enabled = False
                    Me.dtpInspectionDate.Enabled = False
                    Me.dtpTestFireDate.Enabled = False
                Else
                    ' For other types, the asset type found by this name decides through UseDates.
                    ' Changing the checkboxes fires their CheckedChanged handlers, which set the
                    ' pickers' values. An unknown name enables the pickers and leaves the
                    ' checkboxes alone.
                    AT = SysMgr.DBMgr.GetAssetByName(Me.cboAssetType.Text)
                    If Not AT Is Nothing Then
                        If AT.UseDates Then
                            Me.dtpCleaningDate.Enabled = True
                            Me.dtpInspectionDate.Enabled = True
                            Me.dtpTestFireDate.Enabled = True
                            Me.chkUseCleaningDate.Checked = True
                            Me.chkUseInspectionDate.Checked = True
                            Me.chkUseTestFireDate.Checked = True
                        Else
                            Me.dtpCleaningDate.Enabled = False
                            Me.dtpInspectionDate.Enabled = False
                            Me.dtpTestFireDate.Enabled = False
                            Me.chkUseCleaningDate.Checked = False
                            Me.chkUseInspectionDate.Checked = False
                            Me.chkUseTestFireDate.Checked = False
                        End If
                    Else
                        Me.dtpCleaningDate.Enabled = True
                        Me.dtpInspectionDate.Enabled = True
                        Me.dtpTestFireDate.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' Reads the tag data for the last tag seen, through SysMgr.
        Dim lastreaddata As String = SysMgr.ReadTagData(LastTagUint)
        Dim strLastread As String = ""
        If strLastread = lastreaddata Then

            If strLastread <> "" Then
            Else
            End If

        Else
            Application.DoEvents()
        End If

    End Sub

    Private Sub lvQualifications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvQualifications.SelectedIndexChanged

    End Sub

#End Region

    ''' <summary>
    ''' Checking sets the cleaning date to now, and unchecking sets the fixed date 12/31/2200; the
    ''' picker is enabled only while checked. It also runs when the asset-type handler changes the
    ''' checkbox.
    ''' </summary>
    Private Sub chkUseCleaningDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseCleaningDate.CheckedChanged
        If Me.chkUseCleaningDate.Checked Then
            Me.dtpCleaningDate.Value = Now
        Else
            Me.dtpCleaningDate.Value = CDate("12/31/2200")
        End If
        Me.dtpCleaningDate.Enabled = Me.chkUseCleaningDate.Checked
    End Sub

    ''' <summary>
    ''' Same rule as the cleaning date: now when checked, 12/31/2200 when unchecked, picker enabled
    ''' only while checked.
    ''' </summary>
    Private Sub chkUseTestFireDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseTestFireDate.CheckedChanged
        If Me.chkUseTestFireDate.Checked Then
            Me.dtpTestFireDate.Value = Now
        Else
            Me.dtpTestFireDate.Value = CDate("12/31/2200")
        End If
        Me.dtpTestFireDate.Enabled = Me.chkUseTestFireDate.Checked
    End Sub

    ''' <summary>
    ''' Same rule for the inspection date, which Save copies into InspectionDate whether or not the
    ''' box is checked.
    ''' </summary>
    Private Sub chkUseInspectionDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseInspectionDate.CheckedChanged
        If Me.chkUseInspectionDate.Checked Then
            Me.dtpInspectionDate.Value = Now
        Else
            Me.dtpInspectionDate.Value = CDate("12/31/2200")
        End If
        Me.dtpInspectionDate.Enabled = Me.chkUseInspectionDate.Checked
    End Sub
End Class
