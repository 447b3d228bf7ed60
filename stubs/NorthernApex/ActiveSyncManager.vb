' Stand-in for the ActiveSync link to the Windows Mobile handheld, which cannot be had here.
' The device is the folder "HandHeld" under the current folder: it is present when that folder
' exists, and its files are the files in it. Files copied to the desktop land in the program's
' folder.
Public Class ActiveSyncManager
	Private Shared mInstance As ActiveSyncManager
	Private Const DEVICE_FOLDER As String = "HandHeld"

	Public Shared Function GetInstance() As ActiveSyncManager
		If mInstance Is Nothing Then mInstance = New ActiveSyncManager()
		Return mInstance
	End Function

	Public ReadOnly Property IsDevicePresent() As Boolean
		Get
			Return Directory.Exists(DEVICE_FOLDER)
		End Get
	End Property

	Public Function ListHHFiles() As List(Of String)
		Dim result As New List(Of String)
		For Each f As String In Directory.GetFiles(DEVICE_FOLDER)
			result.Add(Path.GetFileName(f))
		Next
		Return result
	End Function

	Public Sub CopyFileToHandHeld(ByVal DesktopFolder As String, ByVal FileName As String, ByVal ConfirmReplace As Boolean)
		Dim target As String = Path.Combine(DEVICE_FOLDER, FileName)
		If ConfirmReplace AndAlso File.Exists(target) Then Throw New IOException(FileName & " already exists on the device")
		File.Copy(Path.Combine(DesktopFolder.Replace("\", "/"), FileName), target, True)
	End Sub

	Public Sub CopyFileToDesktop(ByVal FileName As String, ByVal Overwrite As Boolean)
		File.Copy(Path.Combine(DEVICE_FOLDER, FileName), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName), Overwrite)
	End Sub

	Public Sub DeleteFileFromHandHeld(ByVal FileName As String)
		File.Delete(Path.Combine(DEVICE_FOLDER, FileName))
	End Sub
End Class
