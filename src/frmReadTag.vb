' Form that starts one RFID reader, shows its status in the status bar, and displays what is known
' about each tag it reads. On load, StartUpSystem picks the reader type from settings, builds and
' starts the matching controller and registers it with Globals.SysMgr. The form then subscribes to
' SysMgr.TagRead and enables the reader. Status and tag events are marshalled onto the UI thread
' before UpdateL400State, UpdateS002State or HandleTagRead touch controls. HandleTagRead pauses
' the reader, looks the tag up as an employee and as an asset, reads the tag's stored text, and
' shows it beside a database summary. Closing unsubscribes and shuts the reader down.
Imports NapexCommon
Imports NapexCommon.Utilities
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.Logger.AppLogger

Public Class frmReadTag

#Region "Module memeber variables"
    ''' <summary>
    ''' Set on the first FormClosing so that the shutdown sequence runs only once, even though the
    ''' handler calls Me.Close itself.
    ''' </summary>
    Private booIsClosing As Boolean
    ''' <summary>
    ''' StartUpSystem creates only one of the two controllers, chosen by Reader_Type; the other
    ''' stays Nothing.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing ' The L400 RFID reader
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors; it only ever holds 0 or 1 because the tick handler toggles it
    ''' with Xor 1.
    ''' </summary>
    Private mScanFlashState As Integer = 0 ' Used to flash the "scanning" label in the status bar
    Private mScanFlashColors() As System.Drawing.Color = {Drawing.Color.LimeGreen, Drawing.Color.LightGreen}
    ''' <summary>
    ''' Hex form of the last nonzero tag handled, compared against each new read to suppress
    ''' duplicates.
    ''' </summary>
    Private LastTagID As String
    ''' <summary>
    ''' Raw value of the most recent read, including zero; Button1 uses it to re-read the badge and
    ''' treats 0 as no tag.
    ''' </summary>
    Private LastTagUint As UInt64
    Private EditOnly As Boolean
    Private AllHandGunSerialNumbers As List(Of String)
    Private FormIsLoading As Boolean = True
#End Region
#Region "L400 Reader Start Up"
    Private Sub StartUpSystem()
        ' Set the initial status of the system
        Dim mux() As L400.MuxPattern
        Try
            ' By default, we're using the S002
            Select Case My.Settings.ReaderType
                Case Is = "S002"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
                Case Is = "L400"
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    Globals.SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select
            Select Case Globals.SysMgr.Reader_Type
                Case Is = SystemManager.ReaderType.L400
                    mL400Ctrl = New L400Controller()
                    ' ReDim mux(1) gives two patterns, indices 0 and 1.
                    ReDim mux(1)
                    For i As Integer = 0 To 1
                        mux(i) = New L400.MuxPattern
                        mux(i).RFTagType = L400.TagType.All
                        ' Each pattern emits and receives on its own single channel: i = 0 gives
                        ' mask 1, i = 1 gives mask 2.
                        mux(i).EmitChannelMask = 1 << i
                        mux(i).RcvChannelMask = 1 << i
                        mux(i).PhaseShiftMask = 0
                        ' Pattern 1 (channel mask 2) uses the check-out window power setting;
                        ' pattern 0 (mask 1) uses the inventory power setting.
                        If i = 1 Then
                            mux(i).OutPutPower_mW = My.Settings.CheckOutWindowAntennaPower
                        Else
                            mux(i).OutPutPower_mW = My.Settings.InventoryAntennaPower
                        End If
                        ' Every pattern is bounded to 200 ms and 5 rounds per pass.
                        mux(i).MaxTime_ms = 200
                        mux(i).MaxRounds = 5
                    Next
                    ' The controller that is started and registered is the one built here with the
                    ' address and mux patterns.
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, mux)
                    ' Transport choice must be set before Start so the controller opens the right
                    ' connection.
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    ' The handler is attached before Start so status changes raised during
                    ' start-up reach the status bar.
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    ' Published to the system manager so that other code, including FormClosing,
                    ' can reach the reader.
                    Globals.SysMgr.L400Ctrl = mL400Ctrl
                Case Is = SystemManager.ReaderType.S002
                    ' Uses the configured COM port when the setting is present; when it is Nothing
                    ' the port "Com3" is used.
                    If My.Settings.S002ComPort Is Nothing = False Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002Ctrl_StatusChange
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                        AddHandler mS002Ctrl.StatusChange, AddressOf mS002Ctrl_StatusChange
                    End If
                    mS002Ctrl.Start()
                    ' Make the reader available in the system manager
                    Globals.SysMgr.S002Ctrl = mS002Ctrl
                    ' Paints the initial "On-Line" state directly instead of waiting for the first
                    ' status event.
                    UpdateS002State(S002.S002Control.ReaderTask.None)
                Case Else
                    Throw New Exception("Reader Type is unknown")
            End Select

            tmrScanFlasher.Enabled = True
        Catch ex As Exception
            ' Start-up errors are reported but not rethrown, so the Load handler still subscribes
            ' to tag reads and enables the reader.
            MsgBox(getFullErrorMessage(ex))
        End Try

    End Sub
    ' L400 Status Handling (changes of status code)
    Private Sub UpdateL400State(ByVal Status As L400.L400Control.ReaderTask)
        ' Flashing is stopped first because FlashRFIDScanning(False) resets BackColor to the first
        ' flash color; doing it after the Select would overwrite the colours chosen below.
        If Status <> L400.L400Control.ReaderTask.Scan Then
            ' No longer scanning
            FlashRFIDScanning(False)
        End If
        Select Case Status
            Case Is = L400.L400Control.ReaderTask.Scan
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = L400.L400Control.ReaderTask.Task_Error
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
            Case Is = L400.L400Control.ReaderTask.GetStatus
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = L400.L400Control.ReaderTask.None
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = L400.L400Control.ReaderTask.Initialize
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.Yellow
            Case Is = L400.L400Control.ReaderTask.ShutDown
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
            Case Else
                ' Unlisted states show their numeric value, e.g. a value of 7 is displayed as "? 7
                ' ?".
                Me.tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
        End Select
        ' Flashing starts only after the Scan colours are set, so the timer toggles from a known
        ' starting state.
        If Status = L400.L400Control.ReaderTask.Scan Then
            FlashRFIDScanning(True)
        End If
    End Sub
    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            ' Status events can come from the reader's thread; Invoke blocks that thread until the
            ' status bar has been updated.
            If Me.InvokeRequired Then
                ' Marshal to the GUI thread
                Me.Invoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
                Return
            End If
            UpdateL400State(Status)
        Catch ex As Exception
            ' Failures are logged at WARN and not rethrown so a UI error cannot break the reader's
            ' event loop.
            LogMsg(NorthernApex.Logger.LogLevel.WARN, "frmMain: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub
    ' S002 Status Handling (changes of status code)
    Private Sub UpdateS002State(ByVal Status As S002.S002Control.ReaderTask)
        ' Same ordering as UpdateL400State: stop flashing before setting colours, start it again
        ' afterwards.
        If Status <> S002.S002Control.ReaderTask.Scan Then
            ' No longer scanning
            FlashRFIDScanning(False)
        End If
        Select Case Status
            Case Is = S002.S002Control.ReaderTask.Scan
                Me.tsslReaderStatus.Text = "(( Scanning ))"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = S002.S002Control.ReaderTask.Task_Error
                Me.tsslReaderStatus.Text = "Error"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
            Case Is = S002.S002Control.ReaderTask.GetStatus
                Me.tsslReaderStatus.Text = "Getting Status"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = S002.S002Control.ReaderTask.None
                Me.tsslReaderStatus.Text = "On-Line"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.LimeGreen
            Case Is = S002.S002Control.ReaderTask.Initialize
                Me.tsslReaderStatus.Text = "Initializing"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.Black
                Me.tsslReaderStatus.BackColor = Drawing.Color.Yellow
            Case Is = S002.S002Control.ReaderTask.ShutDown
                Me.tsslReaderStatus.Text = "Stopped"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
            Case Else
                Me.tsslReaderStatus.Text = "? " + CInt(Status).ToString + " ?"
                Me.tsslReaderStatus.ForeColor = Drawing.Color.White
                Me.tsslReaderStatus.BackColor = Drawing.Color.Red
        End Select
        If Status = S002.S002Control.ReaderTask.Scan Then
            FlashRFIDScanning(True)
        End If
    End Sub
    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            ' Unlike the L400 handler, BeginInvoke queues the update and returns at once, so the
            ' S002 thread is not held up by the UI.
            If Me.InvokeRequired Then
                ' Marshal to the GUI thread
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
                Return
            End If
            UpdateS002State(Status)
        Catch ex As Exception
            LogMsg(NorthernApex.Logger.LogLevel.WARN, "frmMain: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub
#End Region
#Region "Helpers for flashing the 'Scanning' label"
    ''' <summary>
    ''' Each tick flips the state, e.g. 0 becomes 1 and shows LightGreen, and the next tick gives 0
    ''' and LimeGreen again.
    ''' </summary>
    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' simple state machine to toggle the label of the Scanning RFID indicator
        Me.mScanFlashState = Me.mScanFlashState Xor 1
        Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(Me.mScanFlashState)
    End Sub
    ''' <summary>
    ''' True restarts the cycle at index 0 with a 500 ms interval, one colour change per half
    ''' second. False stops the timer and leaves the label on LimeGreen.
    ''' </summary>
    Private Sub FlashRFIDScanning(ByVal State As Boolean)
        If State Then
            mScanFlashState = 0
            Me.tmrScanFlasher.Interval = 500
            Me.tmrScanFlasher.Enabled = True
        Else
            Me.tmrScanFlasher.Enabled = False
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region
#Region "Handling Tag Reads"
    ' Tag Read Handling (event, method, and supporting stuff)
    Private Sub sysmgr_HandleTagRead(ByVal TagID As UInt64)
        Try
            ' TagRead is raised by the system manager; BeginInvoke queues the work on the UI
            ' thread so the reader's thread is not blocked.
            If Me.InvokeRequired Then
                ' Marshal to the GUI thread
                Me.BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
                Return
            End If
            HandleTagRead(TagID)
        Catch ex As Exception
            ' Any error reaching this point is shown to the user in a message box.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Pipeline for one tag read: check for a duplicate, pause the reader, run the database
    ''' lookups, read the tag text, build both text panes, then re-enable the reader.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As UInt64)

        Dim TagIDStr As String = ""
        Dim worker As EmployeeRecord = Nothing
        Dim transferRecord As String = ""
        Dim webWorkerRecord As EmployeeRecord = Nothing
        Dim webAssetRecord As AssetRecord = Nothing
        Dim DBRecord As AssetRecord = Nothing
        Dim assetFound As Boolean = False
        Dim WorkerFound As Boolean = False
        Dim TagDescription As String = ""
        Dim ComparisonText As String = ""
        Dim DbRecordText As String = ""

        Try
            ' Stored before the zero check so that a zero read clears the value Button1 relies on.
            Me.LastTagUint = TagID
            ' Sixteen upper-case hex digits, e.g. 255 becomes "00000000000000FF"; this string is
            ' the key for the database lookups.
            TagIDStr = TagID.ToString("X16")
            ' Only a zero ID is ignored. This Return and the duplicate Return are inside the Try,
            ' so the Finally still re-enables the reader.
            If TagID < 1 Then Return

            ' Ignore a repeated read of the same tag
            If TagIDStr = Me.LastTagID Then
                Me.lblStatusMessage.Text = "Duplicate Tag"
                Me.LastTagID = TagIDStr
                Return
            End If
            Me.LastTagID = TagIDStr
            Me.lblTagID.Text = TagIDStr
            Me.lblStatusMessage.Text = "Found Tag"
            ' The reader is paused while the database and the tag are queried, and resumed in the
            ' Finally.
            Globals.SysMgr.DisableRFIDReader()
            ' The same hex ID is checked independently as an employee and as an asset, so both
            ' flags can be true.
            If Globals.SysMgr.DBMgr.EmployeeExists(TagIDStr) Then
                WorkerFound = True
                worker = Globals.SysMgr.DBMgr.GetEmployeeByTagID(TagIDStr)
            End If
            If Globals.SysMgr.DBMgr.AssetExists(TagIDStr) Then
                assetFound = True
                DBRecord = Globals.SysMgr.DBMgr.GetAssetByTagID(TagIDStr)
            End If
            Try
                ' Up to three attempts. In VB, Nothing compares equal to "", so the third attempt
                ' also runs when the second read returned Nothing. Read exceptions are swallowed
                ' and transferRecord keeps its last value.
                transferRecord = Globals.SysMgr.ReadTagData(TagID)
                If transferRecord Is Nothing Then transferRecord = Globals.SysMgr.ReadTagData(TagID)
                If transferRecord = "" Then transferRecord = Globals.SysMgr.ReadTagData(TagID)
            Catch ex As Exception
            End Try
            ' Get the tag read data from the asset manager
            Try

                ' The tag text is parsed as an asset only when the database knows the tag as an
                ' asset; parse errors are swallowed and leave webAssetRecord as Nothing.
                If assetFound Then
                    If transferRecord IsNot Nothing Then
                        webAssetRecord = New AssetRecord(transferRecord, TagID)
                    End If
                End If
            Catch
            End Try
            ' The text is parsed as an employee badge only when the database knows the tag as an
            ' employee; parse errors leave webWorkerRecord as Nothing.
            Try
                ' Get the worker data from the worker manager
                If WorkerFound Then
                    If transferRecord IsNot Nothing Then
                        webWorkerRecord = New EmployeeRecord(transferRecord)
                    End If
                End If
            Catch
            End Try

            TagDescription = ""
            ComparisonText = ""
            DbRecordText = ""
            ' The left pane shows the raw tag text unchanged.
            TagDescription = transferRecord
            ' The asset summary comes from the database record only, not from the tag text.
            If assetFound Then

                If DBRecord IsNot Nothing Then
                    DbRecordText = "Asset Type:  " & DBRecord.Type & vbCrLf
                    DbRecordText &= "Asset ID: " & DBRecord.AssetID & vbCrLf
                    DbRecordText &= "Cleaning Date:  " & DBRecord.CleaningDate & vbCrLf
                    DbRecordText &= "Checked Out Date:  " & DBRecord.DateCHeckedOut & vbCrLf
                    DbRecordText &= "Test Date:  " & DBRecord.TestFireDate & vbCrLf
                    DbRecordText &= "Shift:  " & DBRecord.Shift & vbCrLf
                End If
            End If

            ' The employee section is appended after any asset section, so a tag known as both
            ' shows both.
            If WorkerFound Then
                DbRecordText &= "Employee Name:  " & worker.FullName & vbCrLf
                DbRecordText &= "Employee ID:  " & worker.EmployeeId & vbCrLf
                DbRecordText &= "Shift:  " & worker.Shift & vbCrLf
                DbRecordText &= "Qualifications:  " & vbCrLf
                ' We'll be getting quals from the database, not the worker's tag.
                worker.Qualifications = Globals.SysMgr.DBMgr.GetAllEmployeeQualifications(worker.DB_ID)
                If worker.Qualifications IsNot Nothing Then
                    For Each qual As UserQualification In worker.Qualifications
                        DbRecordText &= "   Qual = " & qual.QualDescription & vbCrLf
                        DbRecordText &= "      Qual Date = " & qual.DateQualified.ToShortDateString & vbCrLf
                        DbRecordText &= "      Qual Expires  " & qual.ExpirationDate.ToShortDateString & vbCrLf
                    Next
                End If
                ' Only the employee ID and handgun serial number are compared; the serial only
                ' when the badge carries one.
                If (worker IsNot Nothing) And (webWorkerRecord IsNot Nothing) Then
                    If worker.EmployeeId <> webWorkerRecord.EmployeeId Then
                        ComparisonText &= "Employee ID from Database (" & worker.EmployeeId & ") does not match what is on the employee badge:  " & webWorkerRecord.EmployeeId & vbCrLf
                    End If
                    ' An empty serial on the badge skips the serial check, so only a non-empty
                    ' badge serial that differs from the database serial is reported.
                    If webWorkerRecord.HandGunSerialNumber <> "" AndAlso worker.HandGunSerialNumber <> webWorkerRecord.HandGunSerialNumber Then
                        ComparisonText &= "Handgun Serial Number from database (" & worker.HandGunSerialNumber & ") does not match what is on the employee badge:  " & webWorkerRecord.HandGunSerialNumber & vbCrLf
                    End If
                End If
            End If

            Me.rtbTag.Text = TagDescription
            ' Mismatch lines are appended after the database summary in the same pane.
            Me.rtbDB.Text = DbRecordText & ComparisonText

        Catch ex2 As Exception
            ' Lookup or display errors are only logged; the panes keep whatever they held before.
            LogMsgUncond(1, "Error in HandleTagRead {0}", ex2.Message)
        Finally
            ' Runs on every exit path, including both early Returns, so the reader is never left
            ' disabled by this method.
            Globals.SysMgr.EnableRFIDReader()
        End Try
    End Sub
    ''' <summary>
    ''' Re-reads the badge for the last tag on demand. Qualifications here are those returned by
    ''' ReadEmployeeBadge, not the database list used by HandleTagRead, and dates are shown in full
    ''' rather than short form.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim msg As String = ""
        Try
            ' A last read of zero, or no read since the form opened, only sets the status message.
            If LastTagUint > 0 Then

                Dim worker As EmployeeRecord
                worker = Globals.SysMgr.ReadEmployeeBadge(LastTagUint)
                If worker IsNot Nothing Then
                    msg = "Badge Read:" & vbCrLf
                    msg &= worker.FirstName & " " & worker.LastName & vbCrLf & "Employee ID = " & worker.EmployeeId & vbCrLf
                    msg &= "HG Serial:  " & worker.HandGunSerialNumber & vbCrLf
                    If worker.Qualifications IsNot Nothing Then
                        For Each qual As UserQualification In worker.Qualifications
                            msg &= "    Qual: " & qual.QualDescription & vbCrLf
                            msg &= "    Obtained: " & qual.DateQualified & vbCrLf
                            msg &= "    Expires: " & qual.ExpirationDate & vbCrLf
                        Next
                    Else
                        ' Appended without a line break, so it ends the message.
                        msg &= "No Qualifications"
                    End If
                    MsgBox(msg)
                Else
                    MsgBox("Data was not read from the tag")
                End If

            Else
                Me.lblStatusMessage.Text = "No Tag read"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Runs the shutdown once. Me.Close below raises FormClosing again, and the flag makes that
    ''' second call return at once.
    ''' </summary>
    Private Sub frmReadTag_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is already in progress.
        If booIsClosing = True Then Return
        booIsClosing = True
        ' Unsubscribing first stops further tag events from reaching the form during and after
        ' shutdown.
        RemoveHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead

        ' Shut down the rfid reader        
        Select Case Globals.SysMgr.Reader_Type
            ' Only the controller for the current Reader_Type is shut down, and only if it was
            ' registered.
            Case Is = SystemManager.ReaderType.L400
                If Globals.SysMgr.L400Ctrl IsNot Nothing Then Globals.SysMgr.L400Ctrl.Shutdown()
            Case Is = SystemManager.ReaderType.S002
                If Globals.SysMgr.S002Ctrl IsNot Nothing Then Globals.SysMgr.S002Ctrl.Shutdown()
        End Select
        ' Start shutdown the UI
        Me.Close()
    End Sub
    ''' <summary>
    ''' Order matters: the reader must be created and registered by StartUpSystem before the form
    ''' subscribes to TagRead and enables scanning.
    ''' </summary>
    Private Sub frmReadTag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Do device discovery stuff
            StartUpSystem()
            ' Hook up an event handler for tag reads
            AddHandler Globals.SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            ' Tell the RFID system to start looking for tags
            Globals.SysMgr.EnableRFIDReader()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
