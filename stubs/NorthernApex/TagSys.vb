' Stand-in for the maker's NorthernApex.RFID.TagSys: what its readers share. There is no reader
' here, so a reader's RF field is a folder under the current folder (TagField), and each file in it
' is one tag: its name is the tag's UID as 16 hex digits (E004010012345678), its bytes are the
' tag's memory, block n at n x block size. Written from Armory's calls only.
Namespace RFID.TagSys

	''' <summary>
	''' A single RF setting handed to an L400 (one tag family, one emit and one receive antenna
	''' mask, one power), the simple form of a list of L400.MuxPattern.
	''' </summary>
	Public Class RFConfiguration
		Friend ReadOnly RFTagType As L400.TagType
		Friend ReadOnly EmitChannelMask As Integer
		Friend ReadOnly RcvChannelMask As Integer
		Friend ReadOnly OutPutPower_mW As Integer

		Public Sub New(ByVal RFTagType As L400.TagType, ByVal EmitChannelMask As Integer, ByVal RcvChannelMask As Integer, ByVal OutPutPower_mW As Integer)
			Me.RFTagType = RFTagType
			Me.EmitChannelMask = EmitChannelMask
			Me.RcvChannelMask = RcvChannelMask
			Me.OutPutPower_mW = OutPutPower_mW
		End Sub
	End Class

	''' <summary>
	''' A reader's RF field: a folder of tag files. Reads past the end of a file give zeros; writes
	''' go into the file and extend it. Only tags in the field (files present) can be read or
	''' written; none is ever made here.
	''' </summary>
	Friend NotInheritable Class TagField
		Private ReadOnly mFolder As String

		Private Sub New(ByVal Folder As String)
			mFolder = Folder
		End Sub

		''' <summary>
		''' The field of the reader named Name (a port name, an IP address, "USB"): the folder of
		''' that name under the current folder. Nothing when the name is empty or there is no such
		''' folder, that is, no reader there.
		''' </summary>
		Friend Shared Function Open(ByVal Name As String) As TagField
			If Name Is Nothing OrElse Name.Trim().Length = 0 Then Return Nothing
			Try
				Dim folder As String = Path.GetFullPath(Path.Combine(Directory.GetCurrentDirectory(), Name.Trim()))
				If Directory.Exists(folder) Then Return New TagField(folder)
			Catch ex As Exception
				' A name that cannot be a folder name: no reader there either.
			End Try
			Return Nothing
		End Function

		Friend ReadOnly Property Folder() As String
			Get
				Return mFolder
			End Get
		End Property

		''' <summary>
		''' False once the folder is gone (the reader was unplugged).
		''' </summary>
		Friend ReadOnly Property IsPresent() As Boolean
			Get
				Return Directory.Exists(mFolder)
			End Get
		End Property

		''' <summary>
		''' The UIDs of the tags in the field, in ascending order. Files whose names are not 16
		''' hex digits are not tags.
		''' </summary>
		Friend Function Inventory() As List(Of ULong)
			Dim result As New List(Of ULong)
			For Each f As String In Directory.GetFiles(mFolder)
				Dim uid As ULong
				If TryParseUID(Path.GetFileName(f), uid) AndAlso Not result.Contains(uid) Then result.Add(uid)
			Next
			result.Sort()
			Return result
		End Function

		''' <summary>
		''' Reads Count bytes of the tag's memory from Offset into a new array. False when the tag
		''' is not in the field.
		''' </summary>
		Friend Function Read(ByVal UID As ULong, ByVal Offset As Integer, ByVal Count As Integer, ByRef Data() As Byte) As Boolean
			Dim tagFile As String = FindTag(UID)
			If tagFile Is Nothing Then Return False
			Dim result(Count - 1) As Byte
			Using fs As New FileStream(tagFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
				If Offset < fs.Length Then
					fs.Position = Offset
					Dim done As Integer = 0
					Do While done < Count
						Dim n As Integer = fs.Read(result, done, Count - done)
						If n <= 0 Then Exit Do
						done += n
					Loop
				End If
			End Using
			Data = result
			Return True
		End Function

		''' <summary>
		''' Writes Count bytes into the tag's memory at Offset: Data from its start, zeros past its
		''' end. False when the tag is not in the field.
		''' </summary>
		Friend Function Write(ByVal UID As ULong, ByVal Offset As Integer, ByVal Data() As Byte, ByVal Count As Integer) As Boolean
			Dim tagFile As String = FindTag(UID)
			If tagFile Is Nothing Then Return False
			Dim bytes(Count - 1) As Byte
			If Data IsNot Nothing Then Array.Copy(Data, bytes, Math.Min(Count, Data.Length))
			Using fs As New FileStream(tagFile, FileMode.Open, FileAccess.Write, FileShare.Read)
				If fs.Length < Offset Then fs.SetLength(Offset)
				fs.Position = Offset
				fs.Write(bytes, 0, Count)
			End Using
			Return True
		End Function

		''' <summary>
		''' Copies Data into Buffer from its start, first making Buffer larger when it is Nothing
		''' or too small for Data.
		''' </summary>
		Friend Shared Sub Fill(ByRef Buffer() As Byte, ByVal Data() As Byte)
			If Buffer Is Nothing OrElse Buffer.Length < Data.Length Then
				Dim larger(Data.Length - 1) As Byte
				If Buffer IsNot Nothing Then Array.Copy(Buffer, larger, Buffer.Length)
				Buffer = larger
			End If
			Array.Copy(Data, Buffer, Data.Length)
		End Sub

		Private Function FindTag(ByVal UID As ULong) As String
			For Each f As String In Directory.GetFiles(mFolder)
				Dim found As ULong
				If TryParseUID(Path.GetFileName(f), found) AndAlso found = UID Then Return f
			Next
			Return Nothing
		End Function

		Private Shared Function TryParseUID(ByVal FileName As String, ByRef UID As ULong) As Boolean
			If FileName.Length <> 16 Then Return False
			Return ULong.TryParse(FileName, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, UID)
		End Function
	End Class

End Namespace
