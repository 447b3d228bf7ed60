Imports NapexCommon
Imports NorthernApex.Logger
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports NorthernApex.RFID.TagSys.S002

''' <summary>
''' Lists every tag the reader finds, each once, and on save records them as one inventory. The
''' reader is started on load and shut down on close.
''' </summary>
Public Class frmInventory
    ''' <summary>
    ''' Kept so StartUpSystem can attach StatusChange before the controller is handed to SysMgr.
    ''' </summary>
    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Index into mScanFlashColors, flipped between 0 and 1 by tmrScanFlasher_Tick.
    ''' </summary>
    Private mScanFlashState As Integer = 0
    Private mScanFlashColors() As Color = New Color() {Color.LimeGreen, Color.LightGreen}

    Private Sub frmInventory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Detaching the handler first keeps reads that arrive after close out of this form's list.
        ' Both steps run on every FormClosing.
        RemoveHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
        Select Case SysMgr.Reader_Type
            Case SystemManager.ReaderType.L400
                If SysMgr.L400Ctrl IsNot Nothing Then SysMgr.L400Ctrl.Shutdown()
            Case SystemManager.ReaderType.S002
                If SysMgr.S002Ctrl IsNot Nothing Then SysMgr.S002Ctrl.Shutdown()
        End Select
    End Sub

    Private Sub frmInventory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The controller is created before the handler is attached. On this form scanning is
            ' always enabled on load.
            StartUpSystem()
            AddHandler SysMgr.TagRead, AddressOf sysmgr_HandleTagRead
            SysMgr.EnableRFIDReader()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#Region "RFID Startup"
    Private Sub StartUpSystem()
        Dim rConfig As RFConfiguration
        Try
            ' Only "L400" selects the L400; any other value uses the S002.
            Select Case My.Settings.ReaderType
                Case "L400"
                    SysMgr.Reader_Type = SystemManager.ReaderType.L400
                Case Else
                    SysMgr.Reader_Type = SystemManager.ReaderType.S002
            End Select
            Select Case SysMgr.Reader_Type
                Case SystemManager.ReaderType.L400
                    ' The antenna power comes from the InventoryAntennaPower setting.
                    rConfig = New RFConfiguration(L400.TagType.EPC_Class1_Gen_2, 1, 1, My.Settings.InventoryAntennaPower)
                    mL400Ctrl = New L400Controller(My.Settings.L400IPAddress, rConfig)
                    mL400Ctrl.UseUSB = My.Settings.L400UseUSB
                    AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                    mL400Ctrl.Start()
                    SysMgr.L400Ctrl = mL400Ctrl
                Case SystemManager.ReaderType.S002
                    ' With no COM port setting, the S002 opens on a fixed default port name.
                    If Not My.Settings.S002ComPort Is Nothing Then
                        mS002Ctrl = New S002Controller(My.Settings.S002ComPort)
                    Else
                        mS002Ctrl = New S002Controller("Com3")
                    End If
                    AddHandler mS002Ctrl.StatusChange, AddressOf mS002ctrl_StatusChange
                    mS002Ctrl.Start()
                    SysMgr.S002Ctrl = mS002Ctrl
                    ' The S002 shows On-Line right after Start; the L400 waits for its first
                    ' StatusChange.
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
        ' Flashing stops before the colors are set, because it resets BackColor to LimeGreen and
        ' would otherwise cover the red of Error or Stopped.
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
                ' A status not listed shows its number; a value of 9 shows "? 9 ?".
                Me.tsslReaderStatus.Text = "? " & CInt(Status).ToString & " ?"
                Me.tsslReaderStatus.ForeColor = Color.White
                Me.tsslReaderStatus.BackColor = Color.Red
        End Select

        ' Flashing starts after the scanning colors are set, so it alternates from them.
        If Status = S002.S002Control.ReaderTask.SCANNING_TAGS Then FlashRFIDScanning(True)
    End Sub

    Public Sub mL400Ctrl_StatusChange(ByVal sender As L400Controller, ByVal Status As L400Controller.ReaderTask)
        Try
            ' Re-posts the status to the UI thread with the same arguments before the status strip
            ' is touched.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New L400Controller.StatusChangeDelegate(AddressOf mL400Ctrl_StatusChange), New Object() {sender, Status})
            Else
                UpdateReaderState(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmInventory: Exception in mL400Ctrl_StatusChange")
        End Try
    End Sub

    Public Sub mS002ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New S002Controller.StatusChangeDelegate(AddressOf mS002ctrl_StatusChange), New Object() {Sender, Status})
            Else
                UpdateReaderState(Status)
            End If
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.DEBUG, "frmInventory: Exception in mS002Ctrl_StatusChange")
        End Try
    End Sub

    Private Sub tmrScanFlasher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScanFlasher.Tick
        ' Xor 1 flips 0 to 1 and back; at 500 ms each color shows for half a second.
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
            Me.tsslReaderStatus.BackColor = Me.mScanFlashColors(0)
        End If
    End Sub
#End Region

#Region "Tag Read Stuff"
    Private Sub sysmgr_HandleTagRead(ByVal TagID As ULong)
        Try
            If Me.InvokeRequired Then
                ' TagRead may come from the reader's thread, so the read is re-posted to the UI
                ' thread before the list is touched.
                BeginInvoke(New SystemManager.TagReadDelegate(AddressOf sysmgr_HandleTagRead), New Object() {TagID})
            Else
                HandleTagRead(TagID)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The reader reports every tag in its field on each pass; a tag already listed is skipped.
    ''' </summary>
    Private Sub HandleTagRead(ByVal TagID As ULong)
        ' 16 zero-padded hex digits. The value serves as the item's text, its Name for
        ' ContainsKey, and the tag ID saved with each inventory detail.
        Dim TagString As String = TagID.ToString("X16")
        Dim AssRec As AssetRecord = Nothing
        Dim LI As ListViewItem
        Try
            ' ContainsKey matches on the Name set below, so each tag is listed once while the form
            ' is open. A TagID of 0 is ignored.
            If TagID < 1 OrElse Me.lvTags.Items.ContainsKey(TagString) Then Exit Sub

            LI = New ListViewItem(TagString)
            LI.Name = TagString
            AssRec = SysMgr.DBMgr.GetAssetByTagID(TagString)
            ' A tag with no asset record gets one sub item, "Unknown"; a known asset gets its
            ' type, serial number and disposition.
            If AssRec Is Nothing Then
                LI.SubItems.Add("Unknown")
            Else
                LI.SubItems.Add(AssRec.Type)
                LI.SubItems.Add(AssRec.SerialNumber)
                LI.SubItems.Add(AssRec.Disposition)
            End If
            Me.lvTags.Items.Add(LI)
            ' The count includes unknown tags as well as known assets.
            Me.lblStatusMessage.Text = Me.lvTags.Items.Count.ToString & " tags read"
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.DEBUG, "Error in HandleTagRead {0}", ex.Message)
        End Try
    End Sub
#End Region

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim InvID As String = ""
        Dim Saved As Boolean = False
        Try
            If Me.lvTags.Items.Count = 0 Then
                Me.lblStatusMessage.Text = "No tags have been read"
                Exit Sub
            End If

            ' One inventory ID ties the master row to every detail row.
            InvID = SysMgr.EncodeInventoryID
            If SysMgr.DBMgr.InsertInventoryMaster(InvID, UserSec.CurrentUser.UserID) Then
                Saved = True
                For Each LI As ListViewItem In Me.lvTags.Items
                    ' A failed detail marks the save as failed, but the loop still inserts the
                    ' remaining tags. If the master insert fails, no detail is inserted.
                    If Not SysMgr.DBMgr.InsertInventoryDetail(LI.Name, InvID) Then Saved = False
                Next
            End If

            ' On failure the form stays open with its list, so Save can be pressed again, which
            ' repeats the master and detail inserts.
            If Saved Then
                Me.Close()
            Else
                MsgBox("Error saving inventory " & InvID & ".  Check Log for error")
            End If
        Catch ex As Exception
            MsgBox("Error during save operation:  " & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
