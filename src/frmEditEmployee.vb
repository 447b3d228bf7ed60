Imports NorthernApex
Imports NapexCommon
Imports NorthernApex.Logger
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports NorthernApex.RFID.TagSys.S002

''' <summary>
''' Registers a new employee or edits an existing one, with the employee's qualifications, and
''' writes the saved record to the badge. The reader is started on load and shut down on close.
''' </summary>
Public Class frmEditEmployee
    ''' <summary>
    ''' Set on the first FormClosing so that the handler removal and the reader shutdown run only
    ''' once, even when closing is raised again.
    ''' </summary>
    Private booIsClosing As Boolean
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, flipped between 0 and 1 by tmrScanFlasher_Tick.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}
    ''' <summary>
    ''' Nothing for a new employee until Save creates the record. In edit mode it is filled into the
    ''' controls on Load and then updated by Save.
    ''' </summary>
    Private CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' True only from the parameterless constructor. Load then enables scanning at once; in edit
    ''' mode scanning starts only from llStartReader.
    ''' </summary>
    Private StartRF As Boolean
    ''' <summary>
    ''' Hex form of the last tag that was either accepted or refused as in use. A later read equal
    ''' to it is not accepted again.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Numeric ID of the badge accepted by a read. It stays 0 until one is accepted, and Save then
    ''' parses the ID from lblTagID instead.
    ''' </summary>
    Private LastTagUint As ULong
    ''' <summary>
    ''' Keeps the qualification detail handlers from writing back while a selection is shown.
    ''' </summary>
    Private ShowingQual As Boolean

    ''' <summary>
    ''' Edit mode: StartRF stays False, so Load does not enable scanning.
    ''' </summary>
    Public Sub New(ByVal EmpRec As EmployeeRecord)
        InitializeComponent()
        CurrentEmployee = EmpRec
    End Sub

    Public Sub New()
        InitializeComponent()
        StartRF = True
    End Sub

    Private Sub frmEditEmployee_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not booIsClosing Then
            booIsClosing = True
            ' A closed form must not take the next form's tag reads.
            RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            ' Shuts down whichever controller SysMgr holds for the configured reader type.
            ' StartUpSystem stored it there, and a Nothing controller is skipped.
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    If SysMgr.L400Ctrl IsNot Nothing Then SysMgr.L400Ctrl.Shutdown()
                Case SystemManager.ReaderType.S002
                    If SysMgr.S002Ctrl IsNot Nothing Then SysMgr.S002Ctrl.Shutdown()
            End Select
            Me.Close()
        End If
    End Sub

    Private Sub frmEditEmployee_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The controller must exist before the TagRead handler is attached and, for a new
            ' employee, before scanning is enabled.
            StartUpSystem()

            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            If StartRF = True Then
                SysMgr.EnableRFIDReader()
                Me.Text = "New Employee"
            Else
                Me.Text = "Edit Employee"
            End If

            ' The hand gun list is filled before the record's serial number is put into the combo
            ' text.
            For Each SN As String In SysMgr.DBMgr.GetAllHandGunSerialNumbers
                Me.cboHandGunSerialNumber.Items.Add(SN)
            Next
            ' The qualification rows must exist before the employee's saved qualifications are
            ' matched to them below.
            LoadQualifications()
            If Not CurrentEmployee Is Nothing Then
                Me.lblTagID.Text = CurrentEmployee.TagID
                Me.txtFirstName.Text = CurrentEmployee.FirstName
                Me.txtLastName.Text = CurrentEmployee.LastName
                Me.txtEmployeeID.Text = CurrentEmployee.EmployeeId
                Me.txtShift.Text = CurrentEmployee.Shift
                Me.cboHandGunSerialNumber.Text = CurrentEmployee.HandGunSerialNumber
                Me.chkFirearmsInstructor.Checked = CurrentEmployee.FirearmsInstructor
                Me.chkSupervisor.Checked = CurrentEmployee.Supervisor

                ' Reloaded from the database by DB_ID, replacing any list the record already
                ' carried.
                CurrentEmployee.Qualifications = SysMgr.DBMgr.GetAllEmployeeQualifications(CurrentEmployee.DB_ID)
                If Not CurrentEmployee.Qualifications Is Nothing Then
                    For Each UQ As UserQualification In CurrentEmployee.Qualifications
                        For Each LLI As ListViewItem In Me.lvQualifications.Items
                            ' Rows are matched by QualID. The row's Tag is swapped for the loaded
                            ' UserQualification, so later edits and Save use its dates and serial
                            ' number. Rows with no match keep today's placeholder dates and stay
                            ' unchecked.
                            If UQ.QualID = LLI.Tag.QualID Then
                                LLI.Tag = UQ
                                LLI.Checked = True
                                ShowQualification(LLI)
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LoadQualifications()
        Dim LI As ListViewItem = Nothing
        Try
            For Each QD As QualificationDefinition In SysMgr.DBMgr.GetAllQualificationDefinitions
                ' Three empty sub items are created up front so that SubItems(1) to (3) exist when
                ' ShowQualification writes them.
                LI = New ListViewItem(New String() {QD.Description, "", "", ""})
                ' Tag holds the qualification as it will be saved; the checked ones are saved and
                ' the others removed.
                Dim UQ As New UserQualification(QD.QualID)
                ' Placeholder dates. A row that is checked but never edited saves today as both
                ' its qualified and its expiration date.
                UQ.DateQualified = Today
                UQ.ExpirationDate = Today
                LI.Tag = UQ
                Me.lvQualifications.Items.Add(LI)
            Next
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.ERROR, "Error Loading Qualifications in edit Employee screen:  {0}", Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub ShowQualification(ByVal LLI As ListViewItem)
        ' Tag is late bound here, so it must hold a UserQualification. Its dates are shown in
        ' short date format in columns 1 and 2, and its serial number in column 3.
        LLI.SubItems(1).Text = LLI.Tag.DateQualified.ToShortDateString
        LLI.SubItems(2).Text = LLI.Tag.ExpirationDate.ToShortDateString
        LLI.SubItems(3).Text = LLI.Tag.SerialNumber
    End Sub

    Private Sub lvQualifications_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvQualifications.SelectedIndexChanged
        ' With no row or several rows selected, the detail controls keep what they show and
        ' nothing is copied into them.
        If Me.lvQualifications.SelectedItems.Count <> 1 Then Exit Sub
        Dim UQ As UserQualification = Me.lvQualifications.SelectedItems(0).Tag
        ' The controls are set one at a time. Without the flag, setting dtpDateQualified raises
        ' ValueChanged, and QualificationDetails_Changed would copy the previous row's expiration
        ' date and serial number, still in the controls, into this row's UserQualification.
        ShowingQual = True
        Me.dtpDateQualified.Value = UQ.DateQualified
        Me.dtpExpirationDate.Value = UQ.ExpirationDate
        Me.txtQualSerialNumber.Text = UQ.SerialNumber
        ShowingQual = False
    End Sub

    Private Sub QualificationDetails_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDateQualified.ValueChanged, dtpExpirationDate.ValueChanged, txtQualSerialNumber.TextChanged
        ' Ignores changes made while a selection is being shown, and changes made when there is no
        ' single row to write to.
        If ShowingQual Or Me.lvQualifications.SelectedItems.Count <> 1 Then Exit Sub
        Dim UQ As UserQualification = Me.lvQualifications.SelectedItems(0).Tag
        ' .Date drops the time part, so a picker value of 3:15 PM on a day is stored as midnight
        ' of that day.
        UQ.DateQualified = Me.dtpDateQualified.Value.Date
        UQ.ExpirationDate = Me.dtpExpirationDate.Value.Date
        UQ.SerialNumber = Me.txtQualSerialNumber.Text
        ' Refreshes the row so the list shows the edit at once.
        ShowQualification(Me.lvQualifications.SelectedItems(0))
    End Sub
#Region "RFID Startup"
    Private Sub StartUpSystem()
        Dim rConfig As RFConfiguration
        Try

            ' Any setting other than "S002" or "L400" falls back to the S002.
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
                    ' The L400 uses the CheckOutWindowAntennaPower setting. Its status display is
                    ' updated only through StatusChange events.
                    rConfig = New RFConfiguration(L400.TagType.EPC_Class1_Gen_2, 1, 1, My.Settings.CheckOutWindowAntennaPower)
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rConfig)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl
                Case SystemManager.ReaderType.S002
                    ' With no COM port setting, the S002 opens on a fixed default port name.
                    If Not My.Settings.S002ComPort Is Nothing Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' For the S002, On-Line is shown right after Start rather than waiting for a
                    ' StatusChange event.
                    UpdateS002State(S002.S002Control.ReaderTask.ON_LINE)
                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select
        Catch ex As Exception
            ' A startup failure is only shown. Load still attaches the tag handler and fills the
            ' form.
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub
#Region "L400 State Management Shite"
    Private Sub UpdateL400State(ByVal Status As L400.L400Control.ReaderTask)

        ' Flashing is stopped before the colors are set, because FlashRFIDScanning(False) resets
        ' BackColor to LimeGreen and would otherwise cover the red of Error or Stopped.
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
                ' A status not listed shows its numeric value; a task value of 9 shows "? 9 ?".
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        ' Flashing starts only after the scanning colors are set, so the timer alternates from
        ' them.
        If Status = L400.L400Control.ReaderTask.SCANNING_TAGS Then
            FlashRFIDScanning(True)
        End If

    End Sub

    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            ' StatusChange may be raised off the UI thread. The call is re-posted to the form's
            ' thread with the same arguments, and UpdateL400State then runs there.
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
    Private Sub UpdateS002State(ByVal Status As S002.S002Control.ReaderTask)

        ' Same order as UpdateL400State: stop flashing, set the colors, then restart flashing only
        ' for scanning.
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

    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            ' Re-posts the call to the UI thread before any control is touched.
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

    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' Xor 1 flips 0 to 1 and back, so at the 500 ms interval each color shows for half a
        ' second.
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State = True Then

            ' Each time scanning begins, the flashing restarts from the first color.
            mScanFlashState = 0
            Me.tmrScanFlasher.Interval = 500
            Me.tmrScanFlasher.Enabled = True
        Else
            Me.tmrScanFlasher.Enabled = False
            ' The first color is left showing when flashing stops.
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region
#Region "Tag Read Stuff"
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            ' TagRead may be raised on the reader's thread, so the read is re-posted to the UI
            ' thread before it touches any control.
            If Me.InvokeRequired Then
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub HandleTagRead(ByVal TagID As ULong)
        Dim TagString As String = ""
        Try
            ' Formatted as 16 upper-case hex digits, zero-padded: a TagID of 255 gives
            ' "00000000000000FF". The same form is checked against the database and parsed back on
            ' Save.
            TagString = TagID.ToString("X16")
            ' TagID is a ULong, so this refuses only 0.
            If TagID < 1 Then Exit Sub

            ' A badge must be blank: a tag already held by an employee or an asset is refused and
            ' scanning stays on. Repeated reads of it keep this message.
            If SysMgr.DBMgr.EmployeeExists(TagString) Or SysMgr.DBMgr.AssetExists(TagString) Then
                LastTagID = TagString
                Me.lblStatusMessage.Text = "This tag is already in use.  Please use a different tag"
                Exit Sub
            End If

            ' A repeat of the tag already accepted changes only the message; lblTagID and
            ' LastTagUint keep it.
            If TagString = LastTagID Then
                Me.lblStatusMessage.Text = "Duplicate Tag"
                Exit Sub
            Else
                LastTagID = TagString
            End If

            ' Kept for the badge write in btnSave_Click.
            LastTagUint = TagID
            Me.lblTagID.Text = TagString
            Me.lblStatusMessage.Text = "Found Tag"

            '***** This acts as a killswitch for the reader
            SysMgr.DisableRFIDReader()
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Error in HandleTagRead {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim m_ErrMsg As String = ""
        Try
            ' lblTagID is filled either by a read or, in edit mode, from the record. So this stops
            ' only a new employee whose badge has not been read.
            If Me.lblTagID.Text = "" Then
                MsgBox("Read the employee's badge to continue", , "Badge Required")
                Exit Sub
            End If

            ' A new record is created only when there is none. The same object becomes
            ' SysMgr.CurrentEmployee, which all later steps use.
            If Me.CurrentEmployee Is Nothing Then Me.CurrentEmployee = New EmployeeRecord
            SysMgr.CurrentEmployee = Me.CurrentEmployee
            SysMgr.CurrentEmployee.TagID = Me.lblTagID.Text
            SysMgr.CurrentEmployee.FirstName = Me.txtFirstName.Text
            SysMgr.CurrentEmployee.LastName = Me.txtLastName.Text
            SysMgr.CurrentEmployee.EmployeeId = Me.txtEmployeeID.Text
            SysMgr.CurrentEmployee.Shift = Me.txtShift.Text
            SysMgr.CurrentEmployee.HandGunSerialNumber = Me.cboHandGunSerialNumber.Text
            SysMgr.CurrentEmployee.FirearmsInstructor = Me.chkFirearmsInstructor.Checked
            SysMgr.CurrentEmployee.Supervisor = Me.chkSupervisor.Checked

            ' SaveEmployee fills m_ErrMsg on failure; it is shown here and also in the Catch.
            If Not SysMgr.SaveEmployee(SysMgr.CurrentEmployee, m_ErrMsg) Then
                MsgBox("Something went wrong while saving this employee:  " & m_ErrMsg)
                Exit Sub
            End If

            ' A new employee's DB_ID is taken from the row just inserted; the badge carries it.
            If SysMgr.CurrentEmployee.DB_ID = 0 Then
                ' This must happen before the qualifications below, which are keyed by DB_ID.
                SysMgr.CurrentEmployee.DB_ID = SysMgr.DBMgr.GetLastEmployeeIDAdded
            End If

            'Save Qualifications
            Dim lstEmpQuals As New List(Of UserQualification)
            ' Every unchecked row is removed by DB_ID and QualID, whether or not the employee had
            ' it. Checked rows go together, with their Tags, to SaveEmployeeQualifications.
            For Each LLI As ListViewItem In Me.lvQualifications.Items
                If LLI.Checked Then
                    lstEmpQuals.Add(LLI.Tag)
                Else
                    SysMgr.DBMgr.RemoveEmployeeQualification(New UserQualification(SysMgr.CurrentEmployee.DB_ID, CInt(LLI.Tag.QualID)))
                End If
            Next

            If SysMgr.DBMgr.SaveEmployeeQualifications(SysMgr.CurrentEmployee, lstEmpQuals) Then
                Me.lblStatusMessage.Text = "Make sure badge is in reader field to write data"
                ' No badge has been read (an edit), so the employee's own badge is written.
                If LastTagUint = 0 Then
                    ' Parses the hex shown in lblTagID: "00000000000000FF" gives 255. Text that is
                    ' not hex throws and reaches the Catch.
                    LastTagUint = Convert.ToUInt64(Me.lblTagID.Text, 16)
                End If
                ' Writes the record's TagString to the badge whose ID is LastTagUint. The database
                ' save has already happened, so a failed write leaves the employee saved but not
                ' on the badge.
                If SysMgr.WriteTagData(SysMgr.CurrentEmployee.TagString, 4, Me.LastTagUint, False) Then
                    Me.lblStatusMessage.Text = "Employee Saved"
                Else
                    MsgBox("Data was not saved to the badge.  (Make sure the badge is on the reader)")
                End If
            Else
                MsgBox("Error saving qualifications for Employee.  Check Log for error")
            End If
            ' The form closes whatever the outcome of the qualification and badge steps. Only a
            ' failed SaveEmployee or an exception keeps it open.
            Me.Close()
        Catch ex As Exception
            MsgBox("Error during save operation:  " & m_ErrMsg & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        ' Clears the last badge, so Save writes to the next accepted read, or to the ID in
        ' lblTagID if none arrives. Scanning then starts, in edit mode too.
        LastTagUint = 0UL
        SysMgr.EnableRFIDReader()
    End Sub
#End Region
End Class
