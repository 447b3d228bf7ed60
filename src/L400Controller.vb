Imports NorthernApex.RFID.TagSys
Imports NorthernApex.RFID.TagSys.L400
Imports System.Threading
Imports NorthernApex.Logger
Imports NorthernApex.Threading
''' <summary>
''' Runs the L400 on a worker thread, like S002Controller. Each pass connects if needed (handing the
''' reader its RF configuration or mux patterns), drains queued commands, and runs one inventory
''' while auto scanning. When idle, it polls reader info as a health check.
''' Events are raised on the thread running ThreadMain, not on the caller's thread.
''' </summary>
Public Class L400Controller
	Inherits ThreadManager
#Region " Events "
	Public Delegate Sub RFIDTagsReadDelegate(ByVal sender As L400Controller, ByVal TagList As List(Of TagEvent))
	Public Delegate Sub StatusChangeDelegate(ByVal sender As L400Controller, ByVal Status As ReaderTask)

	Public Event RFIDTagsRead As RFIDTagsReadDelegate
	Public Event StatusChange As StatusChangeDelegate
#End Region
#Region "  Variables  "
	Private Const CLASS_NAME As String = "L400 Control"
	''' <summary>
	''' This is the longest idle wait between loop passes. Each full timeout triggers one
	''' UpdateReaderInfo health check.
	''' </summary>
	Private Const WAKEUP_INTERVAL_MS As Integer = 10000

	Private mL400 As New L400Comm()
	Private mIPAddress As String = ""
	Private mUseUSB As Boolean = False
	Private mRFConfig As RFConfiguration = Nothing
	Private mMuxPatterns() As MuxPattern = Nothing

	Private mCommandQueue As New BlockingQueue(Of ControlCommands)(5)
	Private mIsConnected As Boolean = False
	Private mAutoScanning As Boolean = False
	Private mStatus As ReaderTask = ReaderTask.Stopped
#End Region
#Region "  Threads  "
	Private mAutoScanEvent As New ManualResetEvent(False)
#End Region
	''' <summary>
	''' The values are those of S002Controller.ReaderTask; the forms take both as the vendor's
	''' L400Control.ReaderTask, whose values match.
	''' </summary>
	Public Enum ReaderTask As Byte
		Idle = 0
		Initializing = 1
		AutoInventory = 5
		Stopped = 254
		Errored = 255
	End Enum
	Public Enum ControlCommands
		AutoScanStart
		AutoScanStop
	End Enum
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal IPAddress As String, ByVal Configuration As RFConfiguration)
		MyClass.New()
		mIPAddress = IPAddress
		mRFConfig = Configuration
	End Sub
	Public Sub New(ByVal IPAddress As String, ByVal MuxPatterns() As MuxPattern)
		MyClass.New()
		mIPAddress = IPAddress
		mMuxPatterns = MuxPatterns
	End Sub
	Private Sub ProcessCommandQueue(ByVal CMD As ControlCommands)
		Select Case CMD
			Case ControlCommands.AutoScanStart
				If mAutoScanning = False Then
					mAutoScanning = True
					ReportStatus(ReaderTask.AutoInventory)
					mAutoScanEvent.Set()
				End If
			Case ControlCommands.AutoScanStop
				mAutoScanEvent.Reset()
				If mAutoScanning = True Then
					mAutoScanning = False
					ReportStatus(ReaderTask.Idle)
				End If
		End Select
	End Sub
	Protected Overrides Sub ThreadMain()
		' Order matters: WaitAny reports the lowest signalled index, so shutdown outranks commands
		' and scanning.
		Dim Wevents(2) As WaitHandle
		Dim ExitLoop As Boolean = False

		Wevents(0) = ShutdownEvent
		Wevents(1) = mCommandQueue.WaitDequeue
		Wevents(2) = mAutoScanEvent

		ReportStatus(ReaderTask.Initializing)
		Do
			Try
				' As in S002Controller: until L400InitEntry succeeds, every pass retries the
				' connection, and queued commands wait for it.
				If (mIsConnected = False) Then
					L400InitEntry()
				Else
					Do While mCommandQueue.IsEmpty = False
						ProcessCommandQueue(mCommandQueue.Dequeue)
					Loop
					If mAutoScanning Then
						InventoryThreadEntry()
					End If
				End If
				' This check comes before WaitAny because the auto scan event stays set while
				' scanning, and this 100 ms wait also paces back-to-back scans.
				If ShutdownEvent.WaitOne(100, False) Then
					' Scanning does not outlive the session; after a new Start it is asked for again.
					mAutoScanEvent.Reset()
					mAutoScanning = False
					ExitLoop = True
					Continue Do
				End If
				Select Case WaitHandle.WaitAny(Wevents, WAKEUP_INTERVAL_MS, False)
					Case WaitHandle.WaitTimeout
						If mIsConnected AndAlso mL400.UpdateReaderInfo = False Then
							ReaderFailed()
						End If
				End Select
			Catch ex As Exception
				AppLogger.LogMsg(LogLevel.WARN, "{0}: {1}", CLASS_NAME, ex.Message)
				ReportStatus(ReaderTask.Errored)
			End Try
		Loop Until ExitLoop
		' This is reached only after shutdown. The reader is disconnected before Stopped is
		' raised.
		mIsConnected = False
		mL400.TurnRFOff()
		mL400.Disconnect()
		ReportStatus(ReaderTask.Stopped)
	End Sub
	Public Overrides ReadOnly Property Name() As String
		Get
			Return CLASS_NAME
		End Get
	End Property
	Public ReadOnly Property L400Comm() As L400Comm
		Get
			Return mL400
		End Get
	End Property
	''' <summary>
	''' Set before Start: True connects over USB instead of to the IP address.
	''' </summary>
	Public Property UseUSB() As Boolean
		Get
			Return mUseUSB
		End Get
		Set(ByVal Value As Boolean)
			mUseUSB = Value
		End Set
	End Property
	Public ReadOnly Property IsConnected() As Boolean
		Get
			Return mIsConnected
		End Get
	End Property
	''' <summary>
	''' Setting only queues a command. The getter keeps the old value until the worker thread
	''' processes it.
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
	''' Each step runs only if the previous one succeeded. mIsConnected becomes True only when all
	''' steps pass; otherwise ThreadMain retries on a later pass. Without a configuration or mux
	''' patterns the reader keeps its own settings.
	''' </summary>
	Private Sub L400InitEntry()
		Dim OK As Boolean

		OK = mL400.Connect(mIPAddress, mUseUSB)
		If OK Then OK = mL400.UpdateReaderInfo()
		If OK AndAlso Not mMuxPatterns Is Nothing Then
			OK = mL400.SetMuxPatterns(mMuxPatterns)
		ElseIf OK AndAlso Not mRFConfig Is Nothing Then
			OK = mL400.SetRFConfiguration(mRFConfig)
		End If
		If OK Then OK = mL400.TurnRFOn()

		If OK Then
			mIsConnected = True
			' After a lost connection, scanning carries on where it was.
			ReportStatus(If(mAutoScanning, ReaderTask.AutoInventory, ReaderTask.Idle))
		Else
			ReaderFailed()
		End If
	End Sub

	Private Sub InventoryThreadEntry()
		Dim LocalTagList As New List(Of TagEvent)
		Try
			If mL400.Inventory(LocalTagList) = False Then
				ReaderFailed()
			End If
		Catch ex As Exception
			ReaderFailed()
		Finally
			' This is raised on every outcome, so subscribers get an empty list after errors or
			' when no tags are seen.
			RaiseEvent RFIDTagsRead(Me, LocalTagList)
		End Try
	End Sub

	''' <summary>
	''' The next pass reconnects. The reason is logged once per failure spell.
	''' </summary>
	Private Sub ReaderFailed()
		mIsConnected = False
		If mStatus <> ReaderTask.Errored Then
			AppLogger.LogMsg(LogLevel.WARN, "{0}: {1}", CLASS_NAME, mL400.LastStatusMessage)
		End If
		ReportStatus(ReaderTask.Errored)
	End Sub

	''' <summary>
	''' Raises StatusChange only when the status differs from the last one raised, so retries while
	''' the reader is missing do not repeat Errored every pass.
	''' </summary>
	Private Sub ReportStatus(ByVal Status As ReaderTask)
		If Status = mStatus Then Return
		mStatus = Status
		RaiseEvent StatusChange(Me, Status)
	End Sub

End Class
