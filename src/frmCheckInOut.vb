Imports NapexCommon
Imports NorthernApex.Logger
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports NorthernApex.RFID.TagSys.S002

''' <summary>
''' Checks assets out to, and in from, the employee whose badge was read last. The reader is
''' started on load and shut down on close.
''' </summary>
Public Class frmCheckInOut
    ''' <summary>
    ''' Built and started in StartUpSystem and also handed to SysMgr.L400Ctrl; FormClosing shuts the
    ''' reader down through SysMgr's reference, not through this field.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, toggled between 0 and 1 by the flash timer.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}
    ''' <summary>
    ''' Nothing until a badge is read; every asset read before then is refused without being added
    ''' to HandledTags.
    ''' </summary>
    Private CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' Tags already handled for the current employee. The reader reports every tag in its field on
    ''' each pass, so an asset left on it would otherwise go out and in again.
    ''' </summary>
    Private HandledTags As New List(Of String)

    ''' <summary>
    ''' The tag handler is removed first so no read reaches the closing form, then the controller
    ''' that StartUpSystem registered with SysMgr, chosen by the same Reader_Type, is shut down.
    ''' </summary>
    Private Sub frmCheckInOut_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
        Select Case SysMgr.Reader_Type
            Case SystemManager.ReaderType.L400
                If SysMgr.L400Ctrl IsNot Nothing Then SysMgr.L400Ctrl.Shutdown()
            Case SystemManager.ReaderType.S002
                If SysMgr.S002Ctrl IsNot Nothing Then SysMgr.S002Ctrl.Shutdown()
        End Select
    End Sub

    Private Sub frmCheckInOut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' StartUpSystem sets SysMgr.Reader_Type and registers the controller before the tag
            ' handler is attached and SysMgr is asked to enable the reader.
            StartUpSystem()
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            SysMgr.EnableRFIDReader()

            For Each Loc As String In SysMgr.DBMgr.GetAllLocations
                Me.cboLocation.Items.Add(Loc)
            Next
            ' A location is selected only when the database returned at least one.
            If Me.cboLocation.Items.Count > 0 Then Me.cboLocation.SelectedIndex = 0
            ' Set without a count check; an empty list throws here, and the catch below shows the
            ' message.
            Me.cboCheckedOutFor.SelectedIndex = 0
            ' For display only; CheckOut and CheckIn read UserSec.CurrentUser.UserID themselves
            ' rather than this label.
            Me.lblAuthorizedBy.Text = UserSec.CurrentUser.UserID
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "RFID Startup"
    Private Sub StartUpSystem()
        Dim rConfig As RFConfiguration
        Try
            ' Any value other than "L400", including an empty setting, selects the S002 reader.
            Select Case My.Settings.ReaderType
                Case "L400"
                    SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    rConfig = New RFConfiguration(L400.TagType.EPC_Class1_Gen_2, 1, 1, My.Settings.CheckOutWindowAntennaPower)
                    ' This constructor passes the configuration and no mux patterns, so the
                    ' controller applies rConfig each time it connects.
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rConfig)
                    ' Set before Start, because the worker reads it when it connects.
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    ' Attached before Start, so the Initializing status the worker raises first is
                    ' not missed.
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl
                Case SystemManager.ReaderType.S002
                    ' With no port in the settings the reader falls back to Com3.
                    If Not My.Settings.S002ComPort Is Nothing Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                    End If
                    AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' On-Line is shown at once; later StatusChange events replace it.
                    UpdateReaderState(S002.S002Control.ReaderTask.ON_LINE)
            End Select
        Catch ex As Exception
            ' Errors are shown and swallowed, so the form still opens without a working reader.
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Both readers' task values line up with S002Control.ReaderTask, so one status display serves
    ''' both.
    ''' </summary>
    Private Sub UpdateReaderState(ByVal Status As S002.S002Control.ReaderTask)
        ' Flashing is stopped before the colors are set, otherwise the next timer tick would paint
        ' a green over the red of Error or Stopped.
        If Status <> S002.S002Control.ReaderTask.SCANNING_TAGS Then FlashRFIDScanning(False)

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
                ' A value with no case is shown by its number, so a status of 7 shows "? 7 ?".
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        ' Started after the colors are set; FlashRFIDScanning resets the index to 0, so the first
        ' tick switches LimeGreen to LightGreen.
        If Status = S002.S002Control.ReaderTask.SCANNING_TAGS Then FlashRFIDScanning(True)
    End Sub

    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                ' The event arrives on the controller's worker thread; this re-posts the same
                ' handler to the UI thread without blocking the worker, and that second call runs
                ' UpdateReaderState inside this same Try. The L400 status is passed on by its
                ' number.
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
            Else
                UpdateReaderState(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmCheckInOut: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub

    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                ' Same re-posting as the L400 handler, for events from the S002 worker thread.
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
            Else
                UpdateReaderState(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmCheckInOut: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub

    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' Xor 1 flips 0 to 1 and 1 to 0, so the background alternates LimeGreen and LightGreen on
        ' each 500 ms tick.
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
            ' Index 0 is restored when flashing stops; UpdateReaderState then sets the color for
            ' the new status.
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region

#Region "Tag Read Stuff"
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                ' TagRead can come from a thread other than the UI thread, so the read is posted
                ' to the UI thread before any label or list is touched.
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A badge selects the employee; an asset then goes out to that employee when it is in, and
    ''' comes back in when it is out.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong)
        ' X16 gives 16 upper-case hex digits padded with zeros, so 255 becomes "00000000000000FF";
        ' this string is the key for the employee and asset lookups and for HandledTags.
        Dim TagString As String = TagID.ToString("X16")
        Dim AssRec As AssetRecord = Nothing
        Try
            ' Tag 0 is ignored, as is any tag already handled for this employee.
            If TagID < 1 OrElse HandledTags.Contains(TagString) Then Exit Sub

            If SysMgr.DBMgr.EmployeeExists(TagString) Then
                ' A repeat read of the current badge is ignored, so HandledTags and the asset list
                ' are kept.
                If CurrentEmployee IsNot Nothing AndAlso CurrentEmployee.TagID = TagString Then Exit Sub
                CurrentEmployee = SysMgr.DBMgr.GetEmployeeByTagID(TagString)
                ' Cleared for a new employee, so an asset handled for the previous employee can be
                ' handled again for this one.
                HandledTags.Clear()
                Me.lblEmployee.Text = CurrentEmployee.FullName
                Me.lblStatusMessage.Text = "Read the assets to check out or in"
                LoadEmployeeAssets()
                Exit Sub
            End If

            AssRec = SysMgr.DBMgr.GetAssetByTagID(TagString)
            If AssRec Is Nothing Then
                ' Unknown tags are marked handled, so later reads of them skip the database
                ' lookup; the message stays until another tag changes it.
                HandledTags.Add(TagString)
                Me.lblStatusMessage.Text = "Unknown tag " & TagString
            ElseIf CurrentEmployee Is Nothing Then
                ' Not added to HandledTags, so the same asset is processed once a badge has been
                ' read.
                Me.lblStatusMessage.Text = "Read the employee badge first"
            Else
                HandledTags.Add(TagString)
                ' "I" goes out and "O" comes in; any other disposition changes nothing, yet the
                ' tag is still marked handled and the list reloaded.
                Select Case AssRec.Disposition
                    Case "I"
                        CheckOut(AssRec)
                    Case "O"
                        CheckIn(AssRec)
                End Select
                LoadEmployeeAssets()
            End If
        Catch ex As Exception
            ' Errors are only logged; the status label keeps its previous text.
            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Error in HandleTagRead {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A refusal leaves the asset in. The reason, or the grace-period caution, is shown.
    ''' </summary>
    Private Sub CheckOut(ByVal AssRec As AssetRecord)
        Dim Reason As String = ""
        ' Reason is shown both on refusal and after a successful checkout.
        If Not SysMgr.DBMgr.EmployeeQualifiedForAsset(CurrentEmployee, AssRec, Reason) Then
            Me.lblStatusMessage.Text = AssRec.Type & " " & AssRec.SerialNumber & " NOT checked out:  " & Reason
            Exit Sub
        End If

        ' All fields are set on the record and written in one UpdateAsset call; the action log is
        ' written only when that call succeeds.
        AssRec.Disposition = "O"
        AssRec.DateCHeckedOut = Now
        AssRec.CurrentUser = CurrentEmployee
        AssRec.CurrentUserID = CurrentEmployee.DB_ID
        ' Purpose and location are taken from the combo boxes as they stand when the asset is
        ' read.
        AssRec.CheckedOutFor = Me.cboCheckedOutFor.Text
        AssRec.CheckedOutLocation = Me.cboLocation.Text
        AssRec.AuthorizedBy = UserSec.CurrentUser.UserID
        If SysMgr.DBMgr.UpdateAsset(AssRec) Then
            SysMgr.DBMgr.InsertActionLog(UserSec.CurrentUser.UserID, AssRec.AssetID.ToString, "Checked out to " & CurrentEmployee.FullName)
            Me.lblStatusMessage.Text = AssRec.Type & " " & AssRec.SerialNumber & " checked out.  " & Reason
        Else
            Me.lblStatusMessage.Text = "Error checking out " & AssRec.Type & " " & AssRec.SerialNumber
        End If
    End Sub

    Private Sub CheckIn(ByVal AssRec As AssetRecord)
        AssRec.Disposition = "I"
        AssRec.DateCheckedIn = Now
        ' LastUser becomes the employee whose badge was read last, which need not be the employee
        ' the asset was checked out to.
        AssRec.LastUser = CurrentEmployee
        If SysMgr.DBMgr.UpdateAsset(AssRec) Then
            SysMgr.DBMgr.InsertActionLog(UserSec.CurrentUser.UserID, AssRec.AssetID.ToString, "Checked in from " & CurrentEmployee.FullName)
            Me.lblStatusMessage.Text = AssRec.Type & " " & AssRec.SerialNumber & " checked in"
        Else
            Me.lblStatusMessage.Text = "Error checking in " & AssRec.Type & " " & AssRec.SerialNumber
        End If
    End Sub

    ''' <summary>
    ''' GetAllAssetsForEmployee also returns assets the employee has brought back, so only those
    ''' still out are listed.
    ''' </summary>
    Private Sub LoadEmployeeAssets()
        Dim LI As ListViewItem
        ' Needs CurrentEmployee, which HandleTagRead sets before every call to this method.
        Me.lvAssets.Items.Clear()
        For Each AssRec As AssetRecord In SysMgr.DBMgr.GetAllAssetsForEmployee(CurrentEmployee)
            If AssRec.Disposition = "O" Then
                LI = New ListViewItem(AssRec.Type)
                LI.SubItems.Add(AssRec.SerialNumber)
                LI.SubItems.Add(AssRec.CheckedOutFor)
                LI.SubItems.Add(AssRec.DateCHeckedOut.ToString)
                Me.lvAssets.Items.Add(LI)
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Closing raises FormClosing, which detaches the tag handler and shuts the reader down.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
