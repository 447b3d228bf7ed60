''' <summary>
''' Holds application-wide state shared across forms: file locations, the current user's security, a
''' COM port name, database connection flags and a list of table names.
''' </summary>
Module Globals

    Public HandHeldDirectory As String = My.Settings.HandHeldPath

    Public DeskTopDirectory As String = My.Application.Info.DirectoryPath & "\"

    Public UserSec As UserSecurity

    Public L400ComPort As String

    Public IsConnectedToMainDatabase As Boolean = False

    Public DBTables As List(Of String) = New List(Of String)

    Public WORKING_DISCONNECTED As Boolean = False

    Public SysMgr As SystemManager = Nothing

End Module
