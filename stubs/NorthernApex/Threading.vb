' Stand-in for the maker's NorthernApex.Threading: ThreadManager (the base of a class that runs its
' work on one worker thread) and BlockingQueue (the command queue such a worker drains). Written
' from Armory's calls only (S002Controller, L400Controller).
Namespace Threading

	''' <summary>
	''' Start runs ThreadMain on a background worker thread. Shutdown sets ShutdownEvent, which
	''' ThreadMain watches, and waits for the thread to end.
	''' </summary>
	Public MustInherit Class ThreadManager
		''' <summary>
		''' How long Shutdown waits for ThreadMain to return. It is bounded so that a worker blocked
		''' on the caller's thread (Control.Invoke from an event handler while the UI thread waits
		''' here) cannot hang the caller for good.
		''' </summary>
		Private Const SHUTDOWN_WAIT_MS As Integer = 2000

		Private ReadOnly mShutdownEvent As New ManualResetEvent(False)
		Private ReadOnly mLock As New Object
		Private mThread As Thread

		Protected MustOverride Sub ThreadMain()

		Public Overridable ReadOnly Property Name() As String
			Get
				Return Me.GetType().Name
			End Get
		End Property

		''' <summary>
		''' Set by Shutdown; ThreadMain returns when it sees it.
		''' </summary>
		Protected ReadOnly Property ShutdownEvent() As ManualResetEvent
			Get
				Return mShutdownEvent
			End Get
		End Property

		''' <summary>
		''' Starts the worker. Does nothing while the worker is still running, so it may be called
		''' again as a "make sure it runs".
		''' </summary>
		Public Sub Start()
			SyncLock mLock
				If mThread IsNot Nothing AndAlso mThread.IsAlive Then Return
				mShutdownEvent.Reset()
				mThread = New Thread(AddressOf Run)
				mThread.IsBackground = True
				mThread.Name = Name
				mThread.Start()
			End SyncLock
		End Sub

		''' <summary>
		''' Asks the worker to stop and waits for it (at most SHUTDOWN_WAIT_MS). Called on the worker
		''' itself it only asks.
		''' </summary>
		Public Sub Shutdown()
			Dim worker As Thread
			SyncLock mLock
				worker = mThread
				mShutdownEvent.Set()
			End SyncLock
			If worker Is Nothing OrElse worker Is Thread.CurrentThread Then Return
			If Not worker.Join(SHUTDOWN_WAIT_MS) Then
				Logger.AppLogger.LogMsg(Logger.LogLevel.WARN, "{0}: worker thread did not end within {1} ms of Shutdown", Name, SHUTDOWN_WAIT_MS)
			End If
		End Sub

		Private Sub Run()
			Try
				ThreadMain()
			Catch ex As Exception
				' An exception leaving ThreadMain would end the whole program; it ends the worker.
				Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ErrorException, "{0}: worker thread ended by an exception: {1}", Name, ex.ToString())
			End Try
		End Sub
	End Class

	''' <summary>
	''' A first-in first-out queue for handing work to a worker thread. Capacity is the initial
	''' size: Enqueue never blocks. Dequeue waits for an item when the queue is empty, and
	''' WaitDequeue is signalled while items wait.
	''' </summary>
	Public Class BlockingQueue(Of T)
		Private ReadOnly mQueue As Queue(Of T)
		Private ReadOnly mItemsWaiting As New ManualResetEvent(False)

		Public Sub New(ByVal Capacity As Integer)
			mQueue = New Queue(Of T)(Capacity)
		End Sub

		Public Sub Enqueue(ByVal Item As T)
			SyncLock mQueue
				mQueue.Enqueue(Item)
				mItemsWaiting.Set()
			End SyncLock
		End Sub

		''' <summary>
		''' Takes the oldest item, waiting for one if the queue is empty.
		''' </summary>
		Public Function Dequeue() As T
			Do
				SyncLock mQueue
					If mQueue.Count > 0 Then
						Dim item As T = mQueue.Dequeue()
						If mQueue.Count = 0 Then mItemsWaiting.Reset()
						Return item
					End If
				End SyncLock
				mItemsWaiting.WaitOne()
			Loop
		End Function

		Public ReadOnly Property IsEmpty() As Boolean
			Get
				SyncLock mQueue
					Return mQueue.Count = 0
				End SyncLock
			End Get
		End Property

		''' <summary>
		''' Signalled while the queue holds items; for WaitHandle.WaitAny beside other events.
		''' </summary>
		Public ReadOnly Property WaitDequeue() As WaitHandle
			Get
				Return mItemsWaiting
			End Get
		End Property
	End Class

End Namespace
