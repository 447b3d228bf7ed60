' Stand-in for the maker's NorthernApex.RFID: the reader-independent tag types. Written from
' Armory's calls only.
Namespace RFID

	''' <summary>
	''' Tag families a reader may be set to look for (S002Comm.SetTagType).
	''' </summary>
	Public Enum TagType
		None = 0
		AllTagTypes = 255
	End Enum

End Namespace

Namespace RFID.ISO15693

	''' <summary>
	''' An ISO 15693 tag as reported by a reader. Armory only names the type (in
	''' S002Controller.ISOTagIdReadDelegate), so it carries nothing here.
	''' </summary>
	Public Class TagInfo
	End Class

End Namespace
