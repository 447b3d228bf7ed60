' Stand-in for the maker's NorthernApex.Utility: ArrayEx, array helpers. Written from Armory's calls
' only.
Namespace Utility

	Public NotInheritable Class ArrayEx
		Private Sub New()
		End Sub

		''' <summary>
		''' A copy of the array in reverse order (the argument is left as it is); Nothing gives
		''' Nothing.
		''' </summary>
		Public Shared Function GetInReverse(ByVal Arr() As Byte) As Byte()
			If Arr Is Nothing Then Return Nothing
			Dim result(Arr.Length - 1) As Byte
			For i As Integer = 0 To Arr.Length - 1
				result(i) = Arr(Arr.Length - 1 - i)
			Next
			Return result
		End Function
	End Class

End Namespace
