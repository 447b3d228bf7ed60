' Runs an RFID reader session on a worker thread that connects over a serial port and then, on
' each pass, drains queued control commands, runs an ISO inventory while auto-scanning, and
' refreshes reader information when idle. Public setters only enqueue commands, and the worker
' thread alone applies them to the auto-scan flag and event. Results and state changes leave
' through events raised on the worker thread. Any failure that clears the connected flag makes the
' next pass reconnect, and the inherited ShutdownEvent ends the loop, which then disconnects and
' reports Stopped.
Imports NorthernApex.RFID
Imports NorthernApex.RFID.TagSys.S002
Imports System.Threading
Imports NorthernApex.Threading
Imports NorthernApex.Utility
Public Class S002Controller
	Inherits ThreadManager
	Private Const ThreadSleep As Integer = 250
#Region " Events "
	Public Delegate Sub RFIDTagsReadDelegate(ByVal sender As S002Controller, ByVal TagList As List(Of UInt64))
	Public Delegate Sub StatusChangeDelegate(ByVal sender As S002Controller, ByVal Status As ReaderTask)
	Public Delegate Sub InputLevelChangeDelegate(ByVal sender As S002Controller, ByVal InputLevel As Byte)
	Public Delegate Sub GetIOLevelDelegate(ByVal sender As S002Controller, ByVal IOStatus As S00xIO)
	Public Delegate Sub ReaderInformationChangeDelegate(ByVal sender As S002Controller, ByVal ReaderInfo As String)
	Public Delegate Sub ISOTagIdReadDelegate(ByVal ISOTagInfo As ISO15693.TagInfo)

	Public Event RFIDTagsRead As RFIDTagsReadDelegate
	Public Event StatusChange As StatusChangeDelegate
	Public Event InputLevelChange As InputLevelChangeDelegate
	Public Event GetIOLevel As GetIOLevelDelegate
	Public Event ReaderInformationChange As ReaderInformationChangeDelegate
	Public Event ISOTagIdRead As ISOTagIdReadDelegate
#End Region
#Region "  Variables  "
	Private Const CLASS_NAME As String = "S00x Control"
	Private Const MIN_WAKEUP_INTERVAL_MS As Integer = 10000
	Private Const MAX_WAKEUP_INTERVAL_MS As Integer = 60000
	Private Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 10000
	''' <summary>
	''' Used as the WaitAny timeout; each time it expires with nothing signalled, the reader info is
	''' queried as a connection check.
	''' </summary>
	Private mWakeupInterval As Integer = DEFAULT_WAKEUP_INTERVAL_MS

	Private mS002 As New S002Comm()
	Private mComPort As String = "COM1"
	Private mErrorCode As Integer
	Private mErrorMessage As String

	Public Class ThreadTask
		Public StartBlock As Byte
		Public NumBlocks As Byte
		Public DataToWrite() As Byte
		Public WriteOptionFlag As Boolean
		Public BlockSize As Byte
		Public UID() As Byte = Nothing

		Public Task As ReaderTask = ReaderTask.Idle
		Public Sub New()
		End Sub
		Public Sub New(ByVal Task As ReaderTask)
			Me.Task = Task
		End Sub
	End Class

	Private mCurrentTask As New ThreadTask
	''' <summary>
	''' Other threads enqueue here and only the worker loop dequeues; its WaitDequeue handle wakes
	''' the loop's wait early.
	''' </summary>
	Private mCommandQueue As New BlockingQueue(Of ControlCommands)(5)
	Private mIsConnected As Boolean = False
	Private mAutoScanning As Boolean = False

#End Region
#Region "  Threads  "
	Private mS00xControlThread As Thread
	''' <summary>
	''' Manual-reset, so while set it stays signalled and WaitAny returns at once on every pass,
	''' making inventories run back to back instead of once per wakeup interval.
	''' </summary>
	Private mAutoScanEvent As New ManualResetEvent(False)
#End Region
	Public Enum ReaderTask As Byte
		Idle
		Initializing
		C270Inventory
		ISOInventory
		C270AutoInventory
		AutoInventory
		SetOutput
		GetIO
		GetReaderStatus
		AutoScanning
		''' <summary>
		''' Kept apart from the sequential values so the terminal states are easy to tell from
		''' working tasks.
		''' </summary>
		Stopped = 254
		Errored = 255
	End Enum
	Public Enum ControlCommands
		AutoScanStart
		AutoScanStop
		ReadTagData
		WriteTagData
		GetReaderStatus
	End Enum
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal ComPort As String)
		MyClass.New()
		mComPort = ComPort
	End Sub
	''' <summary>
	''' Start and stop raise StatusChange only when the flag actually changes, so repeated commands
	''' don't produce duplicate events; stop resets the event even when the flag was already false.
	''' </summary>
	Private Sub ProcessCommandQueue(ByVal CMD As ControlCommands)
		Select Case CMD
			Case ControlCommands.AutoScanStart
				If mAutoScanning = False Then
					mAutoScanning = True
					RaiseEvent StatusChange(Me, ReaderTask.AutoInventory)
					mAutoScanEvent.Set()
				End If
			Case ControlCommands.AutoScanStop
				mAutoScanEvent.Reset()
				If mAutoScanning = True Then
					mAutoScanning = False
					RaiseEvent StatusChange(Me, ReaderTask.Idle)
				End If
			Case ControlCommands.ReadTagData
			Case ControlCommands.WriteTagData

			Case ControlCommands.GetReaderStatus
				UpdateReaderInformationThreadEntry()
		End Select
	End Sub
	Protected Overrides Sub ThreadMain()
		Dim i As Integer = 0
		Dim StatusCounter As Integer
		Dim Wevents(2) As WaitHandle
		Dim ExitLoop As Boolean = False
		Dim ExitSession As Boolean = False

		' WaitAny reports the lowest signalled index, so shutdown wins over queued commands and
		' auto-scan.
		Wevents(0) = ShutdownEvent
		Wevents(1) = mCommandQueue.WaitDequeue
		Wevents(2) = mAutoScanEvent

		Do
			Try
				' While disconnected, every pass retries initialisation; with nothing queued the
				' retries come about once per wakeup interval.
				If (mIsConnected = False) Then
					S00xInitEntry()
				Else
					' Commands are applied before scanning, so a stop queued since the last pass
					' prevents this pass's inventory.
					Do While mCommandQueue.IsEmpty = False
						ProcessCommandQueue(mCommandQueue.Dequeue)
					Loop
					If mAutoScanning Then
						ISOInventoryThreadEntry()
					End If
				End If
				' This 100 ms wait is also the pause between passes, e.g. each auto-scan cycle is
				' roughly 100 ms plus the inventory time.
				If ShutdownEvent.WaitOne(100, False) Then
					If mAutoScanning Then mAutoScanEvent.Reset()
					ExitLoop = True
					Continue Do
				End If
				' Only the timeout case does work; a signalled handle just starts the next pass,
				' where the queue and scan flag are handled.
				Select Case WaitHandle.WaitAny(Wevents, mWakeupInterval, False)
					Case WaitHandle.WaitTimeout
						If mS002.UpdateReaderInfo = False Then
							mErrorCode = mS002.LastStatusCode
							mErrorMessage = mS002.LastStatusMessage
							RaiseEvent StatusChange(Me, ReaderTask.Errored)
							mIsConnected = False
						End If
				End Select
			Catch ex As Exception
				' The loop keeps running after an exception, and the connected flag is left as it
				' was.
				RaiseEvent StatusChange(Me, ReaderTask.Errored)
			End Try
		Loop Until ExitLoop
		mIsConnected = False
		ExitSession = False
		mS002.Disconnect()
		RaiseEvent StatusChange(Me, ReaderTask.Stopped)
	End Sub
	Public Overrides ReadOnly Property Name() As String
		Get
			Return CLASS_NAME
		End Get
	End Property
	Public Property S002Comm() As S002Comm
		Get
			Return mS002
		End Get
		Set(ByVal Value As S002Comm)
			mS002 = Value
		End Set
	End Property
	Public Property COMPort() As String
		Get
			Return mComPort
		End Get
		Set(ByVal Value As String)
			mComPort = Value
		End Set
	End Property
	Public ReadOnly Property IsConnected() As Boolean
		Get
			Return mIsConnected
		End Get
	End Property
	Public ReadOnly Property CurrentTask() As ReaderTask
		Get
			Return mCurrentTask.Task
		End Get
	End Property
	''' <summary>
	''' The getter shows only what the worker has applied, so reading just after setting can still
	''' return the old value.
	''' </summary>
	Public Property AutoScanning() As Boolean
		Get
			Return mAutoScanning
		End Get
		Set(ByVal Value As Boolean)
			If Value Then
				mCommandQueue.Enqueue(ControlCommands.AutoScanStart)
			Else
				mCommandQueue.Enqueue(ControlCommands.AutoScanStop)
			End If
		End Set
	End Property

	''' <summary>
	''' Connects at 38400 baud and requires the info query, RF call and tag-type setting to succeed
	''' in turn; any failure leaves the controller disconnected for a retry on a later pass.
	''' </summary>
	Private Sub S00xInitEntry()
		' Not sure this is even needed now.
		Dim OK As Boolean = False
		Dim InputLevel(7) As Boolean
		Dim OutputStatus(7) As Boolean


		mS002.Connect(mComPort, 38400)
		OK = mS002.UpdateReaderInfo()
		If OK Then
			RaiseEvent ReaderInformationChange(Me, mS002.FirmWareVersion)
			OK = mS002.TurnRFOn(False)
		End If

		If OK Then OK = mS002.SetTagType(TagType.AllTagTypes)

		If OK Then
			mIsConnected = True
		Else
			If mS002.LastStatusCode < 0 Then
			End If
		End If
	End Sub

	Private Sub C270InventoryThreadEntry()
		Dim TagList As New List(Of UInt64)(1)
		Dim s26Tag As UInt64 = 0
		Try
		Catch ex As Exception
			RaiseEvent StatusChange(Me, ReaderTask.Errored)
			mIsConnected = False
		Finally
			RaiseEvent RFIDTagsRead(Me, TagList)
		End Try
	End Sub

	''' <summary>
	''' A false result with status code 0 means no tags answered and is not treated as an error; any
	''' other code drops the connection.
	''' </summary>
	Private Sub ISOInventoryThreadEntry()
		Dim LocalTagList As New List(Of UInt64)
		Try
			If mS002.ISOInventory(LocalTagList) = False Then
				If mS002.LastStatusCode = 0 Then
					' It's ok, no tags are in range.
				Else
					RaiseEvent StatusChange(Me, ReaderTask.Errored)
					mIsConnected = False
				End If
			End If
		Catch ex As Exception
			RaiseEvent StatusChange(Me, ReaderTask.Errored)
			mIsConnected = False
		Finally
			' Raised in Finally, so subscribers get one event per inventory attempt, with whatever
			' the list holds even after a failure.
			RaiseEvent RFIDTagsRead(Me, LocalTagList)
		End Try
	End Sub

	''' <summary>
	''' Runs for the GetReaderStatus command and reports the reader identification, not the firmware
	''' version sent at connect time.
	''' </summary>
	Private Sub UpdateReaderInformationThreadEntry()
		If mS002.UpdateReaderInfo = False Then
			RaiseEvent StatusChange(Me, ReaderTask.Errored)
			mIsConnected = False
		Else
			RaiseEvent ReaderInformationChange(Me, mS002.ReaderIdentification)
		End If
	End Sub

#Region "  Detection  "
	''' <summary>
	''' Uses its own temporary S002Comm, so it never touches a running controller's connection; it
	''' returns true only when both the connect and the info query succeed, and any exception yields
	''' false.
	''' </summary>
	Public Shared Function DetectReader(ByVal ComPort As String, Optional ByVal BaudRate As Integer = 38400) As Boolean
		Dim retval As Boolean = False
		Dim localReader As S002Comm = New S002Comm()
		Try
			localReader.Connect(ComPort, BaudRate)
			If localReader.IsConnected Then
				' We think it worked, better check again and verify via the UpdateReaderInfo routine.
				If localReader.UpdateReaderInfo = True Then
					' It is what we have been looking for.
					retval = True
				Else
					retval = False
				End If
			Else
				retval = False
			End If

		Catch ex As Exception
			retval = False
		Finally
			' Disconnect runs on every path, including after a failed connect or an exception.
			localReader.Disconnect()
			localReader = Nothing
		End Try
		Return retval
	End Function
#End Region

End Class
