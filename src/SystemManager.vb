' Connects a handheld RFID reader of one of two kinds (L400 or S002) to the record database.
' Reader_Type selects which controller and comm object every read, write, scan and inventory call
' uses. The controller properties wire tag-read events into ProcessTagRead, which re-raises each
' tag ID as a ULong through TagRead. Tag memory is read and written as UTF-8 text that AssetRecord
' and EmployeeRecord parse. The Save methods send those records to DBMgr, which the constructor
' creates from the settings. The controller for the chosen reader type must be assigned before any
' reader method runs.
Imports NorthernApex
Imports NorthernApex.Logger
Imports NorthernApex.Utility
Imports NorthernApex.RFID.TagSys
Imports NapexCommon

Public Class SystemManager
    Public AssetTypes As List(Of String)
    Public CurrentAsset As AssetRecord
    Public CurrentEmployee As EmployeeRecord
    ''' <summary>
    ''' Reader_Type defaults to L400 (the enum's value 0) until it is assigned.
    ''' </summary>
    Public Reader_Type As ReaderType
    Public L400Antennas As Integer = 0

    Private mL400Ctrl As L400Controller = Nothing
    Private mS002Ctrl As S002Controller = Nothing
    ''' <summary>
    ''' Comm objects are cached from the controllers by the property setters and are Nothing
    ''' whenever their controller is.
    ''' </summary>
    Private mS002Comm As S002.S002Comm = Nothing
    Private mL400Comm As L400.L400Comm = Nothing
    Public Event TagRead As TagReadDelegate
    Public DBMgr As DBManager

    ''' <summary>
    ''' Assigning a controller moves both event subscriptions from the old controller to the new
    ''' one. Without the RemoveHandler calls, a replaced controller would keep raising tag events
    ''' into this manager.
    ''' </summary>
    Public Property S002Ctrl As S002Controller
        Get
            Return mS002Ctrl
        End Get
        Set(ByVal value As S002Controller)
            If Not (mS002Ctrl Is Nothing) Then
                RemoveHandler mS002Ctrl.StatusChange, AddressOf ms002Ctrl_StatusChange
                RemoveHandler mS002Ctrl.RFIDTagsRead, AddressOf mS002ctrl_RFIDTagsRead
            End If
            mS002Ctrl = value
            mS002Comm = If(mS002Ctrl Is Nothing, Nothing, mS002Ctrl.S002Comm)

            If Not (mS002Ctrl Is Nothing) Then
                AddHandler mS002Ctrl.StatusChange, AddressOf ms002Ctrl_StatusChange
                AddHandler mS002Ctrl.RFIDTagsRead, AddressOf mS002ctrl_RFIDTagsRead
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like S002Ctrl. Handlers are detached from the previous controller before the new one
    ''' is stored and hooked, and the comm reference is cached after that.
    ''' </summary>
    Public Property L400Ctrl As L400Controller
        Get
            Return mL400Ctrl
        End Get
        Set(ByVal value As L400Controller)
            If Not (mL400Ctrl Is Nothing) Then
                RemoveHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                RemoveHandler mL400Ctrl.RFIDTagsRead, AddressOf mL400Ctrl_RFIDTagsRead
            End If
            mL400Ctrl = value

            If Not (mL400Ctrl Is Nothing) Then
                AddHandler mL400Ctrl.StatusChange, AddressOf mL400Ctrl_StatusChange
                AddHandler mL400Ctrl.RFIDTagsRead, AddressOf mL400Ctrl_RFIDTagsRead
            End If
            mL400Comm = If(mL400Ctrl Is Nothing, Nothing, mL400Ctrl.L400Comm)
        End Set
    End Property

    ''' <summary>
    ''' Any Reader_Type other than L400 goes to the S002 controller, so the matching controller must
    ''' be set or this throws.
    ''' </summary>
    Public Sub EnableRFIDReader()
        If Me.Reader_Type = ReaderType.L400 Then
            mL400Ctrl.AutoScanning = True
        Else
            mS002Ctrl.AutoScanning = True
        End If
    End Sub
    Public Sub DisableRFIDReader()
        If Me.Reader_Type = ReaderType.L400 Then
            mL400Ctrl.AutoScanning = False
        Else
            mS002Ctrl.AutoScanning = False
        End If
    End Sub
    Public Sub mL400Ctrl_StatusChange(ByVal sender As Armory.L400Controller, ByVal Status As Armory.L400Controller.ReaderTask)
    End Sub
    Public Sub ms002Ctrl_StatusChange(ByVal Sender As S002Controller, ByVal Status As S002Controller.ReaderTask)
    End Sub

    ''' <summary>
    ''' Each tag's bytes are reversed before BitConverter reads them. On a little-endian platform
    ''' this makes TagData's first byte the most significant byte of the ID, the same form the reads
    ''' send back reversed. Errors are shown in a message box rather than passed to the caller.
    ''' </summary>
    Public Sub mL400Ctrl_RFIDTagsRead(ByVal sender As Armory.L400Controller, ByVal TagList As System.Collections.Generic.List(Of NorthernApex.RFID.TagSys.L400.TagEvent))
        Try
            For Each X As NorthernApex.RFID.TagSys.L400.TagEvent In TagList
                ProcessTagRead(BitConverter.ToUInt64(ArrayEx.GetInReverse(X.TagData), 0))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' S002 tags arrive already as ULong IDs and have no exception handling here, unlike the L400
    ''' handler.
    ''' </summary>
    Public Sub mS002ctrl_RFIDTagsRead(ByVal Sender As S002Controller, ByVal TagList As System.Collections.Generic.List(Of ULong))
        For Each X As ULong In TagList
            ProcessTagRead(X)
        Next

    End Sub
    ''' <summary>
    ''' The single point where tag IDs from both readers reach TagRead subscribers.
    ''' </summary>
    Private Sub ProcessTagRead(ByVal TID As ULong)
        RaiseEvent TagRead(TID)
    End Sub

    ''' <summary>
    ''' MessageBack is left untouched on the insert path. Any exception is wrapped with this
    ''' method's name, which New StackFrame() takes from the current frame.
    ''' </summary>
    Public Function SaveEmployee(ByVal EmpRec As EmployeeRecord, ByRef MessageBack As String) As Boolean
        Try

            ' An employee read from the database (DB_ID set) is updated by its _ID, even with a new
            ' badge. "Tag In Use" is reported whenever this path is taken, even when the update
            ' then succeeds.
            If EmpRec.DB_ID <> 0 OrElse DBMgr.EmployeeExists(EmpRec.TagID) Then
                MessageBack = "Tag In Use"
                If DBMgr.UpdateEmployee(EmpRec) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If DBMgr.InsertEmployee(EmpRec) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Error in " & New StackFrame().GetMethod().Name & "().", ex)
        End Try
    End Function
    ''' <summary>
    ''' Reads 16 blocks starting at block 3 for IDs whose 16-digit hex form starts with "E005",
    ''' otherwise from block 0. It returns Nothing when the read fails, and also after a logged
    ''' exception, since the function then ends without a Return.
    ''' </summary>
    Public Function ReadAssetTag(ByVal TagID As ULong) As AssetRecord
        Dim ReadString As String = ""
        ' VB array bounds are inclusive, so this buffer holds 65 bytes. All of them are decoded,
        ' and zero bytes become NUL characters in ReadString.
        Dim tBuff(64) As Byte
        Dim OB As New System.Text.UTF8Encoding()
        Dim AssRec As AssetRecord = Nothing
        Try
            Dim Offset As Integer
            If TagID.ToString("X16").StartsWith("E005") Then
                Offset = 3
            Else
                Offset = 0
            End If


            Select Case Me.Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, CByte(Offset), CByte(16), tBuff, CByte(4)) Then
                        ReadString = OB.GetString(tBuff)
                        AssRec = New AssetRecord(ReadString, TagID.ToString("X16"))
                    End If
                Case ReaderType.L400
                    ' The L400 takes the tag ID as a reversed byte array, the inverse of the
                    ' conversion in mL400Ctrl_RFIDTagsRead.
                    If Me.L400Ctrl.L400Comm.ISO15693ReadMultipleBlocks(CByte(Offset), CByte(16), tBuff, ArrayEx.GetInReverse(BitConverter.GetBytes(TagID))) Then
                        ReadString = OB.GetString(tBuff)
                        AssRec = New AssetRecord(ReadString, TagID.ToString("X16"))
                    End If
            End Select

            Return AssRec
        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.ErrorsOnly, "Error in SystemManeger.REadAssetTag:  {0}", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Badges are always read from block 0, 28 blocks, with no "E005" offset. It returns Nothing on
    ''' a failed read or a logged exception.
    ''' </summary>
    Public Function ReadEmployeeBadge(ByVal TagID As ULong) As EmployeeRecord
        Dim ReadString As String = ""
        Dim tBuff(64) As Byte
        Dim OB As New System.Text.UTF8Encoding()
        Dim EmpRec As EmployeeRecord = Nothing

        Try
            Select Case Me.Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, CByte(0), CByte(28), tBuff, CByte(4)) Then
                        ReadString = OB.GetString(tBuff)
                        EmpRec = New EmployeeRecord(ReadString)
                    End If
                Case ReaderType.L400
                    If mL400Comm.ISO15693ReadMultipleBlocks(CByte(0), CByte(28), tBuff, ArrayEx.GetInReverse(BitConverter.GetBytes(TagID))) Then
                        ReadString = OB.GetString(tBuff)
                        EmpRec = New EmployeeRecord(ReadString)
                    End If
            End Select
            Return EmpRec
        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.ErrorsOnly, "Error in SystemManeger.ReadEmployeeBadge:  {0}", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Like ReadAssetTag but reads 28 blocks into a 97-byte buffer and returns the raw text. It
    ''' returns "" on a failed read or an unknown reader type.
    ''' </summary>
    Public Function ReadTagData(ByVal TagID As ULong) As String
        Dim ReadString As String = ""
        Dim tBuff(96) As Byte
        Dim OB As New System.Text.UTF8Encoding()

        Dim Offset As Byte
        Try
            Dim TID As String = TagID.ToString("X16")
            If TID.StartsWith("E005") Then
                Offset = 3
            Else
                Offset = 0
            End If

            Select Case Me.Reader_Type
                Case ReaderType.S002
                    If mS002Comm.ISOReadTagBuffer(TagID, Offset, CByte(28), tBuff, CByte(4)) Then
                        ReadString = OB.GetString(tBuff)
                        Return ReadString
                    Else
                        Return ""
                    End If
                Case ReaderType.L400
                    Dim Status As Boolean = False
                    ' The L400 read needs the RF field on, so it is switched on here when RFIsOn
                    ' reports it off.
                    mL400Comm.RFIsOn(Status)
                    If Not Status Then mL400Comm.TurnRFOn()
                    If mL400Comm.ISO15693ReadMultipleBlocks(Offset, CByte(28), tBuff, ArrayEx.GetInReverse(BitConverter.GetBytes(TagID))) Then
                        ReadString = OB.GetString(tBuff)
                        Return ReadString
                    Else
                        Return ""
                    End If
            End Select

        Catch ex As Exception
            ' The exception is rethrown with its message only, so the original stack and type are
            ' not kept.
            Throw New Exception(ex.Message)
        End Try

        Return ""


    End Function
    ''' <summary>
    ''' The caller's WriteOptionFlag is replaced by the tag prefix: True only for "E007" IDs. It
    ''' returns False (the default) on failure, on an unknown reader type and on any logged
    ''' exception, including the "Nothing to write" one.
    ''' </summary>
    Public Function WriteTagData(ByVal TagData As String, ByVal BlockSize As Byte, ByVal TagID As ULong, _
                                 ByVal WriteOptionFlag As Boolean) As Boolean
        Dim bArray() As Byte
        Dim OB As New System.Text.UTF8Encoding
        Dim Blocks As Integer
        Dim TIDarray As Byte()

        TIDarray = BitConverter.GetBytes(TagID)
        Dim TID As String = TagID.ToString("X16")
        If Me.Reader_Type = ReaderType.L400 Then
            ' Only the L400 takes the ID as reversed bytes. The S002 path passes the ULong itself.
            Array.Reverse(TIDarray)
        End If

        Try
            If TID.StartsWith("E007") Then
                'Force writing to all tag timings, or error is generated
                WriteOptionFlag = True
            Else
                WriteOptionFlag = False
            End If

            If TagData Is Nothing Then
                Throw New Exception("Nothing to write")
            End If

            bArray = OB.GetBytes(TagData)
            ' CInt rounds halves to even, so 10 bytes at BlockSize 4 gives 2.5 → 2, +1 = 3 blocks,
            ' and 14 bytes gives 3.5 → 4, +1 = 5.
            Blocks = CInt(bArray.Length / BlockSize) + 1

            Select Case Me.Reader_Type
                Case ReaderType.S002
                    If WriteTagBuffer(TagID, bArray, BlockSize, WriteOptionFlag) Then Return True
                Case ReaderType.L400
                    ' Auto scanning is stopped so inventory traffic does not interleave with the
                    ' write, and the controller is started if it is not connected.
                    DisableRFIDReader()
                    If Not L400Ctrl.IsConnected Then L400Ctrl.Start()

                    If WriteOptionFlag Then
                        mL400Comm.TagSetParam(L400.TagType.ISO_15693, CByte(WriteOptionFlag), L400.TagAttr.DualSV_NS_SC)
                    Else
                        mL400Comm.TagSetParam(L400.TagType.ISO_15693, CByte(WriteOptionFlag), 0)
                    End If

                    If L400Ctrl.L400Comm.TurnRFOn Then
                        ' "E005" tags are written from block 3, where the reads start, as WriteTagBuffer does.
                        If (L400Ctrl.L400Comm.ISO15693WriteTagBuffer(If(TID.StartsWith("E005"), 3, 0), Blocks, bArray, WriteOptionFlag, TIDarray)) Then
                            Return True
                        End If
                    End If
            End Select
        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.ErrorsOnly, "Error writing tag data:  {0}", ex.Message)
        Finally
            ' The field is switched off whenever an L400 controller with a comm exists, whichever
            ' reader type did the write.
            If Not L400Ctrl Is Nothing AndAlso Not L400Ctrl.L400Comm Is Nothing Then L400Ctrl.L400Comm.TurnRFOff()
        End Try

    End Function
    ''' <summary>
    ''' Writes bArray block by block through the S002 comm, starting at block 3 for "E005" IDs and
    ''' at block 0 otherwise. "E007" tags take the multi-block path instead. It returns True only
    ''' when every block is written, and False after a failed block or a logged exception.
    ''' </summary>
    Private Function WriteTagBuffer(ByVal TagID As ULong, ByVal bArray() As Byte, ByVal BlockSize As Integer, _
                                    ByVal WriteOptionFlag As Boolean) As Boolean
        Dim tBuff(BlockSize - 1) As Byte
        Dim Cntr As Integer
        Dim TotalBlocks As Integer
        Dim BytePointer As Integer
        Dim WriteSuccess As Boolean = False
        Dim TestResult As Byte
        Dim OB As New System.Text.UTF8Encoding()
        Dim TotalOut As String = ""
        Dim Retries As Integer
        Dim Offset As Integer

        Dim i As Integer
        Dim j As Integer

        Dim TID As String = TagID.ToString("X16")

        Try

            If TID.StartsWith("E005") Then
                Offset = 3
            Else
                Offset = 0
            End If

            If TID.StartsWith("E007") Then
                WriteOptionFlag = True
            Else
                WriteOptionFlag = False
            End If

            Cntr = Offset
            ' The timing call must succeed before the buffer write. This path always starts at
            ' block 0 with 4-byte blocks, using len/4 + 1 blocks rounded as in WriteTagData.
            If WriteOptionFlag Then
                Dim TestMask As Byte = 63
                Dim CNT As Integer = CInt(bArray.Length / 4) + 1
                If Not mS002Comm.ISOSetAlikeWritingRequestTimings(TestMask, CByte(0)) Then Return False

                If mS002Comm.ISOWriteTagBuffer(0, CNT, bArray, CByte(4), True) Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' Each pass fills tBuff with the next BlockSize bytes and pads with zeros past the
                ' data. For example, 7 bytes at BlockSize 4 gives (7+1)/4 = 2, so i runs 0 to 2.
                ' That writes three blocks, Offset to Offset+2, and bytes 7 to 11 are zeros.
                For i = 0 To ((bArray.Length + 1) / BlockSize)
                    For j = 0 To (BlockSize - 1)
                        If BytePointer >= bArray.Length Then
                            tBuff(j) = CByte(0)
                        Else
                            tBuff(j) = bArray(BytePointer)
                        End If
                        BytePointer += 1
                    Next j
                    WriteSuccess = False
                    ' Each block gets up to six attempts. The first failing block shows a message
                    ' box and stops the write, leaving earlier blocks already written.
                    For Retries = 0 To 5
                        If mS002Comm.ISOWriteSingleBlock(TagID, CByte(Cntr), tBuff, CByte(BlockSize), WriteOptionFlag) Then
                            WriteSuccess = True
                            TotalOut &= OB.GetString(tBuff)
                            Exit For
                        End If
                    Next Retries
                    If WriteSuccess = False Then
                        MsgBox("Error writing block " & Cntr.ToString() & " Please try again")
                        Return False
                    End If
                    Cntr = Cntr + 1
                Next i
            End If
            Return True
        Catch ex As Exception
            ' Exceptions are logged here, and the method returns False.
            AppLogger.LogMsgUncond(Logger.LogLevel.ErrorsOnly, "Error writing tag buffer:  {0}", ex.Message)
            Application.DoEvents()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the ID only when the inventory succeeds and finds exactly one tag. Otherwise the
    ''' function ends without a Return and gives 0.
    ''' </summary>
    Public Function GetTagID() As ULong
        Dim TID As ULong
        Dim Taglist As List(Of ULong) = Nothing
        Select Case Me.Reader_Type
            Case ReaderType.S002
                If S002Ctrl.S002Comm.ISOInventory(Taglist) Then
                    If (Taglist.Count = 1) Then
                        Return Taglist(0)
                    End If
                End If
            Case ReaderType.L400
                Dim Events As List(Of L400.TagEvent) = Nothing
                ' As with the S002, an ID is returned only when exactly one tag is in the field.
                If mL400Comm.Inventory(Events) AndAlso Events.Count = 1 Then
                    Return BitConverter.ToUInt64(ArrayEx.GetInReverse(Events(0).TagData), 0)
                End If

        End Select

    End Function

    ''' <summary>
    ''' MessageBack is passed only to InsertAssRec. An update leaves it untouched.
    ''' </summary>
    Public Function SaveAsset(ByVal AssRec As AssetRecord, ByRef MessageBack As String) As Boolean
        Try
            If DBMgr.AssetExists(AssRec.TagID) Then
                If DBMgr.UpdateAsset(AssRec) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If DBMgr.InsertAssRec(AssRec, MessageBack) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Error in " & New StackFrame().GetMethod().Name & "().", ex)
        End Try
    End Function

    ''' <summary>
    ''' When neither a connection string nor disconnected mode is set, DBMgr stays Nothing.
    ''' GetAllAssetTypes then throws, and the error is logged, so construction still succeeds but
    ''' AssetTypes is Nothing.
    ''' </summary>
    Public Sub New()
        Try
            ' DBMgr is created when a connection string is set or when working disconnected. In
            ' disconnected mode the SQL Server Compact file is used instead.
            If My.Settings.SQLConnectionString <> "" OrElse WORKING_DISCONNECTED Then
                If WORKING_DISCONNECTED Then
                    DBMgr = New DBManager("Data Source=" & My.Settings.SQLCEFileLocation & ";", True)
                Else
                    DBMgr = New DBManager(My.Settings.SQLConnectionString, False)
                End If
            End If
            AssetTypes = DBMgr.GetAllAssetTypes()
        Catch ex As Exception
            AppLogger.LogMsgUncond(Logger.LogLevel.ErrorsCritical, "Couldn't create new system manager.  DBMGR:  {0}", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a 17-digit local timestamp down to milliseconds followed by five random digits.
    ''' Next's upper bound is exclusive, so the value is 10000 to 99998 and the ID is always 22
    ''' characters.
    ''' </summary>
    Public Function EncodeInventoryID() As String
        ' One generator for every call: generators made in the same tick share a seed.
        Static RND As New Random()
        Dim RandomNumber As Integer = RND.Next(10000, 99999)
        Return Now.ToString("yyyyMMddHHmmssfff", Globalization.CultureInfo.InvariantCulture) & RandomNumber.ToString()
    End Function
    ''' <summary>
    ''' Inverse of EncodeInventoryID. INVNumber is everything after the 17 timestamp digits. The
    ''' date is rebuilt as MM/dd/yyyy HH:mm:ss, which the invariant culture reads month first, so
    ''' the milliseconds (characters 14 to 16) are dropped. The input must be at least 18 characters
    ''' long with numeric fields, or Substring, CInt or Parse throws.
    ''' </summary>
    Public Function DecodeInventoryID(ByVal InventoryID As String, ByRef INVNumber As Integer) As Date
        INVNumber = CInt(InventoryID.Substring(17))
        Dim Day As String
        Day = InventoryID.Substring(4, 2) & "/" & InventoryID.Substring(6, 2) & "/" & InventoryID.Substring(0, 4) & " " & _
        InventoryID.Substring(8, 2) & ":" & InventoryID.Substring(10, 2) & ":" & InventoryID.Substring(12, 2)
        Return Date.Parse(Day, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' L400 is first, so it is the value 0 that unassigned ReaderType fields hold.
    ''' </summary>
    Public Enum ReaderType
        L400
        S002
    End Enum

    ''' <summary>
    ''' Signature of the TagRead event, which carries the tag ID as the ULong that both handlers
    ''' produce.
    ''' </summary>
    Public Delegate Sub TagReadDelegate(ByVal TID As ULong)
End Class
