' Stand-in for the maker's NorthernApex.RFID.TagSys.S002: the S002 ISO 15693 reader on a serial
' port. Its field is the folder named by the port (Connect("Com2", 38400) opens the folder Com2
' under the current folder); see TagField. Written from Armory's calls only.
Namespace RFID.TagSys.S002

	''' <summary>
	''' The S002's task codes, under both sets of names the forms use. The values are those of
	''' Armory's S002Controller.ReaderTask (and L400Controller.ReaderTask), whose StatusChange the
	''' forms take as this type.
	''' </summary>
	Public NotInheritable Class S002Control
		Private Sub New()
		End Sub

		Public Enum ReaderTask As Byte
			None = 0
			ON_LINE = 0
			Initialize = 1
			STARTING_UP = 1
			Scan = 5
			SCANNING_TAGS = 5
			GetStatus = 8
			GETTING_STATUS = 8
			ShutDown = 254
			STOPPED = 254
			Task_Error = 255
			[ERROR] = 255
		End Enum
	End Class

	''' <summary>
	''' The S002's input and output levels. Armory only names the type (in
	''' S002Controller.GetIOLevelDelegate), so it carries nothing here.
	''' </summary>
	Public Class S00xIO
	End Class

	''' <summary>
	''' One S002 reader. Calls may come from several threads; each runs alone. A call that fails
	''' returns False and leaves the reason in LastStatusCode (below zero) and LastStatusMessage;
	''' ISOInventory returns False with LastStatusCode 0 when no tag is in the field.
	''' </summary>
	Public Class S002Comm
		Private Const STATUS_OK As Integer = 0
		Private Const STATUS_NO_READER As Integer = -1
		Private Const STATUS_NO_TAG As Integer = -2
		Private Const STATUS_NOT_ONE_TAG As Integer = -3
		Private Const STATUS_BAD_ARGUMENT As Integer = -4
		Private Const STATUS_IO_ERROR As Integer = -5

		Private ReadOnly mLock As New Object
		Private mField As TagField
		Private mPort As String = ""
		Private mBaudRate As Integer
		Private mRFOn As Boolean
		Private mTagType As TagType = TagType.AllTagTypes
		Private mTimingMask As Byte
		Private mTimingOptions As Byte
		Private mFirmWareVersion As String = ""
		Private mReaderIdentification As String = ""
		Private mStatusCode As Integer = STATUS_OK
		Private mStatusMessage As String = ""

		''' <summary>
		''' Opens the reader on Port (the folder of that name). False, and not connected, when
		''' there is none.
		''' </summary>
		Public Function Connect(ByVal Port As String, ByVal BaudRate As Integer) As Boolean
			SyncLock mLock
				mField = TagField.Open(Port)
				mPort = If(Port, "")
				mBaudRate = BaudRate
				mRFOn = False
				If mField Is Nothing Then Return Fail(STATUS_NO_READER, "No S002 reader on " & mPort)
				Return Succeed()
			End SyncLock
		End Function

		Public Sub Disconnect()
			SyncLock mLock
				mField = Nothing
				mRFOn = False
			End SyncLock
		End Sub

		Public ReadOnly Property IsConnected() As Boolean
			Get
				SyncLock mLock
					Return mField IsNot Nothing
				End SyncLock
			End Get
		End Property

		''' <summary>
		''' Asks the reader who it is; False when it does not answer (not connected, or its
		''' folder is gone).
		''' </summary>
		Public Function UpdateReaderInfo() As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mFirmWareVersion = "S002 stand-in " & GetType(S002Comm).Assembly.GetName().Version.ToString()
				mReaderIdentification = String.Format("S002 on {0} at {1} baud (tag folder {2})", mPort, mBaudRate, mField.Folder)
				Return Succeed()
			End SyncLock
		End Function

		Public ReadOnly Property FirmWareVersion() As String
			Get
				Return mFirmWareVersion
			End Get
		End Property

		Public ReadOnly Property ReaderIdentification() As String
			Get
				Return mReaderIdentification
			End Get
		End Property

		Public ReadOnly Property LastStatusCode() As Integer
			Get
				Return mStatusCode
			End Get
		End Property

		Public ReadOnly Property LastStatusMessage() As String
			Get
				Return mStatusMessage
			End Get
		End Property

		''' <summary>
		''' Switches the RF field on; Continuous False lets the reader power it per command. The
		''' folder needs neither: tags are seen whenever the reader is connected.
		''' </summary>
		Public Function TurnRFOn(ByVal Continuous As Boolean) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mRFOn = True
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' The tag families the reader looks for; with TagType.None it finds none.
		''' </summary>
		Public Function SetTagType(ByVal Type As TagType) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mTagType = Type
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Lists the UIDs of the tags in the field into TagList (made when Nothing). False with
		''' LastStatusCode 0 when there are none.
		''' </summary>
		Public Function ISOInventory(ByRef TagList As List(Of ULong)) As Boolean
			SyncLock mLock
				If TagList Is Nothing Then TagList = New List(Of ULong)
				If Not Present() Then Return False
				Try
					If mTagType <> TagType.None Then TagList.AddRange(mField.Inventory())
				Catch ex As Exception
					Return Fail(STATUS_IO_ERROR, ex.Message)
				End Try
				If TagList.Count = 0 Then
					Fail(STATUS_OK, "No tag in the field")
					Return False
				End If
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Reads NumBlocks blocks of BlockSize bytes, from StartBlock, of the tag TagID into
		''' Buffer from its start. Buffer is made larger when it is too small.
		''' </summary>
		Public Function ISOReadTagBuffer(ByVal TagID As ULong, ByVal StartBlock As Byte, ByVal NumBlocks As Byte, ByRef Buffer() As Byte, ByVal BlockSize As Byte) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				If BlockSize = 0 Then Return Fail(STATUS_BAD_ARGUMENT, "Block size 0")
				Try
					Dim data() As Byte = Nothing
					If Not mField.Read(TagID, CInt(StartBlock) * BlockSize, CInt(NumBlocks) * BlockSize, data) Then
						Return Fail(STATUS_NO_TAG, "Tag " & TagID.ToString("X16") & " is not in the field")
					End If
					TagField.Fill(Buffer, data)
				Catch ex As Exception
					Return Fail(STATUS_IO_ERROR, ex.Message)
				End Try
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Writes block Block (BlockSize bytes from Data, zeros past its end) of the tag TagID.
		''' </summary>
		Public Function ISOWriteSingleBlock(ByVal TagID As ULong, ByVal Block As Byte, ByVal Data() As Byte, ByVal BlockSize As Byte, ByVal OptionFlag As Boolean) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				Return WriteBlocks(TagID, Block, 1, Data, BlockSize)
			End SyncLock
		End Function

		''' <summary>
		''' Writes NumBlocks blocks of BlockSize bytes, from StartBlock, of the one tag in the
		''' field: Data from its start, zeros past its end. Fails unless exactly one tag is there.
		''' </summary>
		Public Function ISOWriteTagBuffer(ByVal StartBlock As Byte, ByVal NumBlocks As Byte, ByVal Data() As Byte, ByVal BlockSize As Byte, ByVal OptionFlag As Boolean) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				Dim tags As List(Of ULong)
				Try
					tags = mField.Inventory()
				Catch ex As Exception
					Return Fail(STATUS_IO_ERROR, ex.Message)
				End Try
				If tags.Count <> 1 Then Return Fail(STATUS_NOT_ONE_TAG, tags.Count & " tags in the field, not one")
				Return WriteBlocks(tags(0), StartBlock, NumBlocks, Data, BlockSize)
			End SyncLock
		End Function

		''' <summary>
		''' Sets which of the reader's write request timings it tries (Mask, a bit per timing) for
		''' tags that need them alike. A file takes any timing, so this is only kept.
		''' </summary>
		Public Function ISOSetAlikeWritingRequestTimings(ByVal Mask As Byte, ByVal Options As Byte) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mTimingMask = Mask
				mTimingOptions = Options
				Return Succeed()
			End SyncLock
		End Function

		Private Function WriteBlocks(ByVal TagID As ULong, ByVal StartBlock As Integer, ByVal NumBlocks As Integer, ByVal Data() As Byte, ByVal BlockSize As Integer) As Boolean
			If BlockSize = 0 Then Return Fail(STATUS_BAD_ARGUMENT, "Block size 0")
			Try
				If Not mField.Write(TagID, StartBlock * BlockSize, Data, NumBlocks * BlockSize) Then
					Return Fail(STATUS_NO_TAG, "Tag " & TagID.ToString("X16") & " is not in the field")
				End If
			Catch ex As Exception
				Return Fail(STATUS_IO_ERROR, ex.Message)
			End Try
			Return Succeed()
		End Function

		''' <summary>
		''' True when connected and the folder is still there; otherwise records why not.
		''' </summary>
		Private Function Present() As Boolean
			If mField Is Nothing Then Return Fail(STATUS_NO_READER, "S002 not connected")
			If Not mField.IsPresent Then Return Fail(STATUS_NO_READER, "S002 on " & mPort & " does not answer")
			Return True
		End Function

		Private Function Succeed() As Boolean
			mStatusCode = STATUS_OK
			mStatusMessage = ""
			Return True
		End Function

		Private Function Fail(ByVal Code As Integer, ByVal Message As String) As Boolean
			mStatusCode = Code
			mStatusMessage = Message
			Return False
		End Function
	End Class

End Namespace
