' Stand-in for the maker's NorthernApex.RFID.TagSys.L400: the L400 multi-antenna reader on the
' network or USB. Its field is the folder named by its IP address, or "USB" over USB, under the
' current folder; see TagField. UIDs go in and come out as 8 bytes, most significant first
' (E0 04 01 00 12 34 56 78 for E004010012345678). Written from Armory's calls only.
Namespace RFID.TagSys.L400

	''' <summary>
	''' The L400's tag families. It is kept in a module, not directly in the namespace, so that a
	''' file importing both NorthernApex.RFID and this namespace gets RFID.TagType for a bare
	''' TagType; L400.TagType still finds this one.
	''' </summary>
	Public Module L400Types
		<Flags()>
		Public Enum TagType
			ISO_15693 = 1
			EPC_Class1_Gen_2 = 2
			All = ISO_15693 Or EPC_Class1_Gen_2
		End Enum
	End Module

	''' <summary>
	''' Tag attributes for TagSetParam.
	''' </summary>
	<Flags()>
	Public Enum TagAttr
		DualSV_NS_SC = 1
	End Enum

	''' <summary>
	''' The L400's task codes, under both sets of names the forms use. The values are those of
	''' Armory's L400Controller.ReaderTask and S002Controller.ReaderTask, whose StatusChange the
	''' forms take as this type.
	''' </summary>
	Public NotInheritable Class L400Control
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
	''' One step of the L400's antenna multiplexing: the tag family, the antennas that emit and
	''' receive (a bit per antenna), the power and how long or how many rounds to search.
	''' </summary>
	Public Class MuxPattern
		Public RFTagType As TagType = TagType.All
		Public EmitChannelMask As Integer
		Public RcvChannelMask As Integer
		Public PhaseShiftMask As Integer
		Public OutPutPower_mW As Integer
		Public MaxTime_ms As Integer
		Public MaxRounds As Integer
	End Class

	''' <summary>
	''' A tag the L400 saw: TagData is its UID, most significant byte first.
	''' </summary>
	Public Class TagEvent
		Private ReadOnly mTagData() As Byte

		Friend Sub New(ByVal TagData() As Byte)
			mTagData = TagData
		End Sub

		Public ReadOnly Property TagData() As Byte()
			Get
				Return mTagData
			End Get
		End Property
	End Class

	''' <summary>
	''' One L400 reader. Calls may come from several threads; each runs alone. A call that fails
	''' returns False and leaves the reason in LastStatusMessage. A UID argument of Nothing means
	''' the one tag in the field (the call fails unless there is exactly one). The RF state is kept
	''' and reported, but the folder's tags answer whether RF is on or not.
	''' </summary>
	Public Class L400Comm
		''' <summary>
		''' The ISO 15693 block size the L400 reads and writes in.
		''' </summary>
		Private Const BLOCK_SIZE As Integer = 4
		Private Const USB_FOLDER As String = "USB"

		Private ReadOnly mLock As New Object
		Private mField As TagField
		Private mName As String = ""
		Private mRFOn As Boolean
		Private mConfig As RFConfiguration
		Private mMuxPatterns() As MuxPattern
		Private mTagType As TagType = TagType.ISO_15693
		Private mOptionFlag As Byte
		Private mTagAttr As TagAttr
		Private mStatusMessage As String = ""

		''' <summary>
		''' Opens the reader at IPAddress, or on USB when UseUSB. False, and not connected, when
		''' there is none.
		''' </summary>
		Public Function Connect(ByVal IPAddress As String, ByVal UseUSB As Boolean) As Boolean
			SyncLock mLock
				mName = If(UseUSB, USB_FOLDER, If(IPAddress, ""))
				mField = TagField.Open(mName)
				mRFOn = False
				If mField Is Nothing Then Return Fail("No L400 reader at " & If(UseUSB, "USB", "'" & mName & "'"))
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
		''' Asks the reader for its state; False when it does not answer (not connected, or its
		''' folder is gone).
		''' </summary>
		Public Function UpdateReaderInfo() As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				Return Succeed()
			End SyncLock
		End Function

		Public ReadOnly Property LastStatusMessage() As String
			Get
				Return mStatusMessage
			End Get
		End Property

		''' <summary>
		''' Sets one RF configuration in place of any mux patterns.
		''' </summary>
		Public Function SetRFConfiguration(ByVal Config As RFConfiguration) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				If Config Is Nothing Then Return Fail("No RF configuration")
				mConfig = Config
				mMuxPatterns = Nothing
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Sets the mux patterns an inventory runs through, in place of any RF configuration.
		''' </summary>
		Public Function SetMuxPatterns(ByVal Patterns() As MuxPattern) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				If Patterns Is Nothing OrElse Patterns.Length = 0 Then Return Fail("No mux patterns")
				mMuxPatterns = CType(Patterns.Clone(), MuxPattern())
				mConfig = Nothing
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Lists the tags in the field into TagList (made when Nothing), each once. The field is
		''' reached when some mux pattern (or the RF configuration) emits and receives on an antenna
		''' with power above zero, or when neither was set; otherwise no tag is seen. The folder does
		''' not tell tag families apart, so every tag in it answers any family.
		''' </summary>
		Public Function Inventory(ByRef TagList As List(Of TagEvent)) As Boolean
			SyncLock mLock
				If TagList Is Nothing Then TagList = New List(Of TagEvent)
				If Not Present() Then Return False
				If Not FieldReached() Then Return Succeed()
				Try
					For Each uid As ULong In mField.Inventory()
						TagList.Add(New TagEvent(UIDBytes(uid)))
					Next
				Catch ex As Exception
					Return Fail(ex.Message)
				End Try
				Return Succeed()
			End SyncLock
		End Function

		Public Function TurnRFOn() As Boolean
			Return SetRF(True)
		End Function

		Public Function TurnRFOff() As Boolean
			Return SetRF(False)
		End Function

		Public Function RFIsOn(ByRef IsOn As Boolean) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				IsOn = mRFOn
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Sets the tag family, option flag and attributes the tag commands use. A file takes
		''' every write however it is flagged, so these are only kept.
		''' </summary>
		Public Function TagSetParam(ByVal Type As TagType, ByVal OptionFlag As Byte, ByVal Attributes As TagAttr) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mTagType = Type
				mOptionFlag = OptionFlag
				mTagAttr = Attributes
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Reads NumBlocks 4-byte blocks, from StartBlock, of the tag UID (Nothing: the one tag in
		''' the field) into Buffer from its start. Buffer is made larger when it is too small.
		''' </summary>
		Public Function ISO15693ReadMultipleBlocks(ByVal StartBlock As Byte, ByVal NumBlocks As Byte, ByRef Buffer() As Byte, ByVal UID() As Byte) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				Try
					Dim tagID As ULong
					If Not FindTag(UID, tagID) Then Return False
					Dim data() As Byte = Nothing
					If Not mField.Read(tagID, CInt(StartBlock) * BLOCK_SIZE, CInt(NumBlocks) * BLOCK_SIZE, data) Then
						Return Fail("Tag " & tagID.ToString("X16") & " is not in the field")
					End If
					TagField.Fill(Buffer, data)
				Catch ex As Exception
					Return Fail(ex.Message)
				End Try
				Return Succeed()
			End SyncLock
		End Function

		''' <summary>
		''' Writes NumBlocks 4-byte blocks, from StartBlock, of the tag UID (Nothing: the one tag in
		''' the field): Data from its start, zeros past its end.
		''' </summary>
		Public Function ISO15693WriteTagBuffer(ByVal StartBlock As Byte, ByVal NumBlocks As Byte, ByVal Data() As Byte, ByVal OptionFlag As Boolean, ByVal UID() As Byte) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				Try
					Dim tagID As ULong
					If Not FindTag(UID, tagID) Then Return False
					If Not mField.Write(tagID, CInt(StartBlock) * BLOCK_SIZE, Data, CInt(NumBlocks) * BLOCK_SIZE) Then
						Return Fail("Tag " & tagID.ToString("X16") & " is not in the field")
					End If
				Catch ex As Exception
					Return Fail(ex.Message)
				End Try
				Return Succeed()
			End SyncLock
		End Function

		Private Function SetRF(ByVal IsOn As Boolean) As Boolean
			SyncLock mLock
				If Not Present() Then Return False
				mRFOn = IsOn
				Return Succeed()
			End SyncLock
		End Function

		Private Function FieldReached() As Boolean
			If mMuxPatterns IsNot Nothing Then
				For Each p As MuxPattern In mMuxPatterns
					If p IsNot Nothing AndAlso p.EmitChannelMask <> 0 AndAlso p.RcvChannelMask <> 0 AndAlso p.OutPutPower_mW > 0 Then Return True
				Next
				Return False
			End If
			If mConfig IsNot Nothing Then
				Return mConfig.EmitChannelMask <> 0 AndAlso mConfig.RcvChannelMask <> 0 AndAlso mConfig.OutPutPower_mW > 0
			End If
			Return True
		End Function

		''' <summary>
		''' The tag a UID argument names: the 8 bytes most significant first, or with Nothing the
		''' one tag in the field.
		''' </summary>
		Private Function FindTag(ByVal UID() As Byte, ByRef TagID As ULong) As Boolean
			If UID Is Nothing Then
				Dim tags As List(Of ULong) = mField.Inventory()
				If tags.Count <> 1 Then Return Fail(tags.Count & " tags in the field, not one")
				TagID = tags(0)
				Return True
			End If
			If UID.Length <> 8 Then Return Fail("A UID is 8 bytes, not " & UID.Length)
			TagID = 0
			For Each b As Byte In UID
				TagID = (TagID << 8) Or b
			Next
			Return True
		End Function

		Private Shared Function UIDBytes(ByVal TagID As ULong) As Byte()
			Dim result(7) As Byte
			For i As Integer = 7 To 0 Step -1
				result(i) = CByte(TagID And &HFFUL)
				TagID >>= 8
			Next
			Return result
		End Function

		''' <summary>
		''' True when connected and the folder is still there; otherwise records why not.
		''' </summary>
		Private Function Present() As Boolean
			If mField Is Nothing Then Return Fail("L400 not connected")
			If Not mField.IsPresent Then Return Fail("L400 at " & mName & " does not answer")
			Return True
		End Function

		Private Function Succeed() As Boolean
			mStatusMessage = ""
			Return True
		End Function

		Private Function Fail(ByVal Message As String) As Boolean
			mStatusMessage = Message
			Return False
		End Function
	End Class

End Namespace
