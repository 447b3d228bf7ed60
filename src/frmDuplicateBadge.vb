Imports NorthernApex
Imports NapexCommon
Imports NorthernApex.Logger
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports NorthernApex.RFID.TagSys.S002

''' <summary>
''' Moves a chosen employee to a new blank badge and writes the employee's record to it. The reader
''' is started on load and shut down on close.
''' </summary>
Public Class frmDuplicateBadge
    ''' <summary>
    ''' FormClosing calls Me.Close from inside itself; this flag makes that nested call, and any
    ''' later one, skip the body.
    ''' </summary>
    Private booIsClosing As Boolean
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}
    ''' <summary>
    ''' Tag last read, as hex; also set to a refused in-use tag, and compared against to spot a
    ''' repeat read.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Numeric form of the accepted blank tag, kept for WriteTagData.
    ''' </summary>
    Private LastTagUint As ULong

    Private Sub frmDuplicateBadge_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not booIsClosing Then
            booIsClosing = True
            ' A closed form must not take the next form's tag reads.
            RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    If SysMgr.L400Ctrl IsNot Nothing Then SysMgr.L400Ctrl.Shutdown()
                Case SystemManager.ReaderType.S002
                    If SysMgr.S002Ctrl IsNot Nothing Then SysMgr.S002Ctrl.Shutdown()
            End Select
            ' Reaches FormClosing again, where booIsClosing is already True, so the shutdown runs
            ' once.
            Me.Close()
        End If
    End Sub

    Private Sub frmDuplicateBadge_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' As on the check-in form, the controller is set up and registered with SysMgr before
            ' the tag handler is attached and the reader enabled.
            StartUpSystem()
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            SysMgr.EnableRFIDReader()

            For Each Emp As EmployeeRecord In SysMgr.DBMgr.GetAllEmployees
                ' The combo holds the EmployeeRecord objects themselves, so SelectedItem is an
                ' EmployeeRecord in the handlers below.
                Me.cboEmployees.Items.Add(Emp)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cboEmployees_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEmployees.SelectedIndexChanged
        ' SelectedItem is typed Object, so TagID is resolved at run time.
        Me.lblCurrentTagID.Text = Me.cboEmployees.SelectedItem.TagID
    End Sub
#Region "RFID Startup"
    Private Sub StartUpSystem()
        Dim rConfig As RFConfiguration
        Try

            ' "S002" and any unrecognised value both select the S002 reader.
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
                    ' The same configuration as the check-in form, with the antenna power taken
                    ' from CheckOutWindowAntennaPower.
                    rConfig = New RFConfiguration(L400.TagType.EPC_Class1_Gen_2, 1, 1, My.Settings.CheckOutWindowAntennaPower)
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rConfig)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl
                Case SystemManager.ReaderType.S002
                    If Not My.Settings.S002ComPort Is Nothing Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        ' The handler is attached in both branches, before Start, so the first
                        ' status from the worker reaches the form.
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    End If
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' On-Line is shown at once; later StatusChange events replace it.
                    UpdateS002State(S002.S002Control.ReaderTask.ON_LINE)
                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select
        Catch ex As Exception
            ' Errors are shown and swallowed, so the form still opens without a working reader.
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub
#Region "L400 State Management Shite"
    ''' <summary>
    ''' Status arrives as an L400Controller.ReaderTask converted by its number, so each case matches
    ''' the controller value with the same number.
    ''' </summary>
    Private Sub UpdateL400State(ByVal Status As L400.L400Control.ReaderTask)

        ' The empty SCANNING_TAGS case leaves the timer running; any other status stops it before
        ' the colors are set, so a tick cannot repaint them.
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
                ' A value with no case is shown by its number, so a status of 7 shows "? 7 ?".
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        ' Restarted from index 0, so the first tick switches LimeGreen to LightGreen.
        If Status = L400.L400Control.ReaderTask.SCANNING_TAGS Then
            FlashRFIDScanning(True)
        End If

    End Sub

    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                ' Raised on the controller's worker thread; the handler is re-posted to the UI
                ' thread without blocking the worker, and that second call runs UpdateL400State
                ' inside this same Try.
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

        ' Same stop-then-paint order as UpdateL400State, for the S002 status values.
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
            If Me.InvokeRequired Then
                ' Same re-posting to the UI thread as the L400 handler.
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
        ' Xor 1 flips the index between 0 and 1, alternating LimeGreen and LightGreen every 500
        ' ms.
        mScanFlashState = mScanFlashState Xor 1
        tsslReaderStatus.BackColor = mScanFlashColors(mScanFlashState)
    End Sub

    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State = True Then

            mScanFlashState = 0
            Me.tmrScanFlasher.Interval = 500
            Me.tmrScanFlasher.Enabled = True
        Else
            Me.tmrScanFlasher.Enabled = False
            ' Index 0 is restored when flashing stops; the calling update then sets the color for
            ' the new status.
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region
#Region "Tag Read Stuff"
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                ' Tag reads may come from another thread, so they are posted to the UI thread
                ' before labels are touched.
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
            ' X16 gives 16 upper-case hex digits padded with zeros, the same key format the
            ' database lookups use.
            TagString = TagID.ToString("X16")
            ' Tag 0 is ignored.
            If TagID < 1 Then Exit Sub

            ' The new badge must be blank: a tag already held by an employee or an asset is
            ' refused and scanning stays on. Repeated reads of it keep this message.
            If SysMgr.DBMgr.EmployeeExists(TagString) Or SysMgr.DBMgr.AssetExists(TagString) Then
                LastTagID = TagString
                Me.lblStatusMessage.Text = "This tag is already in use.  Please use a different tag"
                Exit Sub
            End If

            ' A second read of the tag just accepted, for instance after the reader is started
            ' again from the link, only shows this message and leaves the captured tag as it is.
            If TagString = LastTagID Then
                Me.lblStatusMessage.Text = "Duplicate Tag"
                Exit Sub
            Else
                LastTagID = TagString
            End If

            ' LastTagUint addresses the badge when it is written; lblNewTagID holds the hex string
            ' that btnCreate checks and saves to the database.
            LastTagUint = TagID
            Me.lblNewTagID.Text = TagString
            Me.lblStatusMessage.Text = "Found Tag"

            '***** This acts as a killswitch for the reader
            SysMgr.DisableRFIDReader()
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Error in HandleTagRead {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' Taken before the Try; when nothing is selected it is Nothing and the check below stops
        ' the click.
        Dim Emp As EmployeeRecord = Me.cboEmployees.SelectedItem
        Try
            ' Or evaluates both sides even when Emp is Nothing, which does no harm here because
            ' the right side only reads the label.
            If Emp Is Nothing Or Me.lblNewTagID.Text = "" Then
                MsgBox("Choose the employee and read the new badge to continue", , "Employee and Badge Required")
                Exit Sub
            End If

            ' The database is moved from the old badge to the new one before anything is written
            ' to the badge.
            If Not SysMgr.DBMgr.UpdateEmployeeBadge(Emp.TagID, Me.lblNewTagID.Text) Then
                MsgBox("Something went wrong while moving the employee to the new badge")
                Exit Sub
            End If
            ' Emp is the combo's own item, so the combo's record now carries the new tag; the
            ' label is cleared, so a second click needs a new badge read.
            Emp.TagID = Me.lblNewTagID.Text
            Me.lblCurrentTagID.Text = Emp.TagID
            Me.lblNewTagID.Text = ""

            Me.lblStatusMessage.Text = "Make sure badge is in reader field to write data"
            ' Written to the badge kept in LastTagUint; if this fails, the database already points
            ' to the new badge and only the write is reported.
            If SysMgr.WriteTagData(Emp.TagString, 4, Me.LastTagUint, False) Then
                Me.lblStatusMessage.Text = "Duplicate Badge Created"
            Else
                MsgBox("Data was not saved to the badge.  (Make sure the badge is on the reader)")
            End If
        Catch ex As Exception
            MsgBox("Error creating duplicate badge:  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which detaches the tag handler and shuts the reader down.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub llStartReader_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartReader.LinkClicked
        ' Turns the reader back on after HandleTagRead switched it off, so another blank badge can
        ' be read.
        SysMgr.EnableRFIDReader()
    End Sub
#End Region
End Class
