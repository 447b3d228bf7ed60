' Stand-in for the maker's NorthernApex.Logger: the application-wide logger (AppLogger) that hands
' each message to the loggers added to it: FileLogger (a log file beside the program) and
' DebugLogger (the debug output). Written from Armory's calls only.
Namespace Logger

	''' <summary>
	''' How serious a message is. A lower value is more serious; a logger made with a level takes
	''' the messages at that level and every more serious one, so Debug takes them all.
	''' </summary>
	Public Enum LogLevel
		ErrorsCritical = 0
		SEVERE = 1
		ErrorException = 2
		[Error] = 3
		ERR = 4
		ErrorsOnly = 5
		WARN = 6
		Debug = 7
	End Enum

	''' <summary>
	''' A place log lines go to. Only this library makes kinds of it.
	''' </summary>
	Public MustInherit Class LoggerBase
		Private ReadOnly mLevel As LogLevel

		Friend Sub New(ByVal Level As LogLevel)
			mLevel = Level
		End Sub

		''' <summary>
		''' True when a message at Level is to be written by this logger.
		''' </summary>
		Friend Function Takes(ByVal Level As LogLevel) As Boolean
			Return Level <= mLevel
		End Function

		Friend MustOverride Sub Write(ByVal Line As String)
	End Class

	''' <summary>
	''' Appends lines to "&lt;program&gt;.log" in the program's folder.
	''' </summary>
	Public Class FileLogger
		Inherits LoggerBase
		Private Shared ReadOnly FileLock As New Object
		Private ReadOnly mPath As String

		Public Sub New(ByVal Level As LogLevel)
			MyBase.New(Level)
			Dim entry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
			Dim name As String = If(entry Is Nothing, "NorthernApex", entry.GetName().Name)
			mPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".log")
		End Sub

		Friend Overrides Sub Write(ByVal Line As String)
			SyncLock FileLock
				File.AppendAllText(mPath, Line & Environment.NewLine)
			End SyncLock
		End Sub
	End Class

	''' <summary>
	''' Writes lines to the debug output (what Debug.WriteLine writes to, whatever the build).
	''' </summary>
	Public Class DebugLogger
		Inherits LoggerBase
		Private Shared ReadOnly Output As New DefaultTraceListener()

		Public Sub New(ByVal Level As LogLevel)
			MyBase.New(Level)
		End Sub

		Friend Overrides Sub Write(ByVal Line As String)
			SyncLock Output
				Output.WriteLine(Line)
			End SyncLock
		End Sub
	End Class

	''' <summary>
	''' The loggers of the application. Messages are formatted with String.Format only when
	''' arguments are given, so a message without arguments may contain braces. Logging never
	''' throws to its caller.
	''' </summary>
	Public NotInheritable Class AppLogger
		Private Shared ReadOnly mLoggers As New List(Of LoggerBase)

		Private Sub New()
		End Sub

		Public Shared Sub Clear()
			SyncLock mLoggers
				mLoggers.Clear()
			End SyncLock
		End Sub

		Public Shared Sub Add(ByVal Logger As LoggerBase)
			If Logger Is Nothing Then Throw New ArgumentNullException("Logger")
			SyncLock mLoggers
				mLoggers.Add(Logger)
			End SyncLock
		End Sub

		''' <summary>
		''' Logs to each logger whose level takes Level.
		''' </summary>
		Public Shared Sub LogMsg(ByVal Level As LogLevel, ByVal Message As String, ByVal ParamArray Args() As Object)
			Write(Level, False, Message, Args)
		End Sub

		''' <summary>
		''' Logs to every logger, whatever its level.
		''' </summary>
		Public Shared Sub LogMsgUncond(ByVal Level As LogLevel, ByVal Message As String, ByVal ParamArray Args() As Object)
			Write(Level, True, Message, Args)
		End Sub

		Private Shared Sub Write(ByVal Level As LogLevel, ByVal Always As Boolean, ByVal Message As String, ByVal Args() As Object)
			Dim line As String = Nothing
			SyncLock mLoggers
				For Each target As LoggerBase In mLoggers
					If Always OrElse target.Takes(Level) Then
						If line Is Nothing Then line = MakeLine(Level, Message, Args)
						Try
							target.Write(line)
						Catch ex As Exception
							' A logger that cannot write (a locked or read-only file) is skipped.
						End Try
					End If
				Next
			End SyncLock
		End Sub

		Private Shared Function MakeLine(ByVal Level As LogLevel, ByVal Message As String, ByVal Args() As Object) As String
			Dim text As String = If(Message, "")
			If Args IsNot Nothing AndAlso Args.Length > 0 Then
				Try
					text = String.Format(text, Args)
				Catch ex As FormatException
					' Braces that are not placeholders: keep the message and list the arguments.
					Dim parts(Args.Length - 1) As String
					For i As Integer = 0 To Args.Length - 1
						parts(i) = Convert.ToString(Args(i))
					Next
					text = text & " " & String.Join(", ", parts)
				End Try
			End If
			Return String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}", DateTime.Now, Level, text)
		End Function
	End Class

End Namespace
