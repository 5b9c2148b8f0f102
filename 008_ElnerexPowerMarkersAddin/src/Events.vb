' Bridges the host application's event system to the add-in's map tracking. It registers idle,
' document, selection, object and marker-pane events with the host. Each handler turns the raw
' event source into documents or topics and forwards them to o_Maps or to the per-map notification
' methods. A single module-level token, e_ActiveEventHandler, guards against reentry: most
' handlers do their work only when no other handler holds it, and release it afterwards. External
' documents reported on activation are parked in a queue and activated from the idle handler once
' they finish loading. p_CreateEvents must run before any handler can fire, and p_DestroyEvents
' disables every registration, drops it and frees the token.
Option Strict On

Imports Application = Elnerex.MindManager.Interop.Application
Imports Boundary = Elnerex.MindManager.Interop.Boundary
Imports Datapoint = Elnerex.MindManager.Interop.Datapoint
Imports Diagram = Elnerex.MindManager.Interop.Diagram
Imports Document = Elnerex.MindManager.Interop.Document
Imports DocumentObject = Elnerex.MindManager.Interop.DocumentObject
Imports MapFixedRange = Elnerex.MindManager.Interop.MapFixedRange
Imports MindManager = Elnerex.MindManager.Interop
Imports Note = Elnerex.MindManager.Interop.Note
Imports Relationship = Elnerex.MindManager.Interop.Relationship
Imports Topic = Elnerex.MindManager.Interop.Topic

Friend Module Events

#Region "Events"

	''' <summary>
	''' Each WithEvents field binds one host registration to the matching Handles method below. A
	''' field left Nothing after a failed registration never fires.
	''' </summary>
	Private WithEvents m_EventIdle As MindManager.Interop.Event
	''' <summary>
	''' Runs the per-idle map work through clsTransactionWrapper. It is created right after the idle
	''' registration and cleared with it on failure, so it exists whenever the idle handler can
	''' fire.
	''' </summary>
	Private o_IdleTransaction As clsTransactionWrapper
	Private WithEvents m_EventDocActivated As MindManager.Interop.Event
	Private WithEvents m_EventDocClosing As MindManager.Interop.Event
	Private WithEvents m_EventSelectionChanged As MindManager.Interop.Event
	Private WithEvents m_EventBeforeObjectModified As MindManager.Interop.Event
	Private WithEvents m_EventAfterObjectModified As MindManager.Interop.Event
	Private WithEvents m_EventObjectAdded As MindManager.Interop.Event
	Private WithEvents m_EventObjectDeleted As MindManager.Interop.Event
	Private WithEvents m_EventMarkerPaneRefreshed As MindManager.Interop.Event

	''' <summary>
	''' Kinds of change passed to the maps' NotifyTopicChange and NotifyObjectChange. Modifications
	''' arrive as separate Before and After notifications, while adds and deletes are single
	''' notifications.
	''' </summary>
	Friend Enum enumTopicChangeNotifications As Integer
		tce_Added
		tce_Deleted
		tce_BeforeModified
		tce_AfterModified
	End Enum

	''' <summary>
	''' Each registration has its own Try block, so a failure logs through p_HandleError, leaves
	''' only that field Nothing and lets the rest proceed. The Boolean pair chooses before-time or
	''' after-time delivery. That is why the modified flag is registered twice, and why the deleted
	''' registration, whose handler checks for the before time, uses the opposite pair from the
	''' added one, whose handler checks for the after time.
	''' </summary>
	Friend Sub p_CreateEvents()
		Dim i_EventFlag As Integer

		' Idle event
		Try
			i_EventFlag = 1
			m_EventIdle = Utilities.m_MindManager.Events.AddUserInterfaceEvent(i_EventFlag, False, True)
			o_IdleTransaction = New clsTransactionWrapper("Idle Event")
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagIdle", "", ex)
			m_EventIdle = Nothing
		End Try

		' ObjectOpened events
		Try
			i_EventFlag = 128
			m_EventDocActivated = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, False, True)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagDocumentActivated", "", ex)
			m_EventDocActivated = Nothing
		End Try

		' ObjectClosed events
		Try
			i_EventFlag = 64
			m_EventDocClosing = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, True, False)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagDocumentClosed", "", ex)
			m_EventDocClosing = Nothing
		End Try

		' SelectionChanged events
		Try
			i_EventFlag = 2048
			m_EventSelectionChanged = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, False, True)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagDocumentSelectionChanged", "", ex)
			m_EventSelectionChanged = Nothing
		End Try

		' One flag, two registrations: the first feeds m_EventBeforeObjectModified_Fire and the
		' second m_EventAfterObjectModified_Fire. If either call throws, both fields are cleared
		' so the pair stays consistent.
		Try
			i_EventFlag = 4
			m_EventBeforeObjectModified = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, True, False)
			m_EventAfterObjectModified = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, False, True)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagObjectModified", "", ex)
			m_EventBeforeObjectModified = Nothing
			m_EventAfterObjectModified = Nothing
		End Try

		Try
			i_EventFlag = 1
			m_EventObjectAdded = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, False, True)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagObjectAdded", "", ex)
			m_EventObjectAdded = Nothing
		End Try

		Try
			i_EventFlag = 2
			m_EventObjectDeleted = Utilities.m_MindManager.Events.AddDocumentEvent(i_EventFlag, True, False)
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagObjectDeleted", "", ex)
			m_EventObjectDeleted = Nothing
		End Try

		'Marker Pane Refreshed Event
		Try
			' The marker-pane event is requested only when the host version, converted by
			' f_VersionToDouble, reaches this threshold. Below it the field stays Nothing and
			' f_HasMarkerPaneRefreshedEvent reports False.
			If (f_VersionToDouble(Utilities.f_GetMMVersion) >= 10.001162) Then
				i_EventFlag = 4
				m_EventMarkerPaneRefreshed = Utilities.m_MindManager.Events.AddUserInterfaceEvent(i_EventFlag, False, True)
			End If
		Catch ex As System.Exception
			p_HandleError("While registering mmEventFlagMarkersPaneRefreshed", "", ex)
			m_EventMarkerPaneRefreshed = Nothing
		End Try

		o_ExtDocQueue = New clsDocumentPile
		o_ExtDocQueue.Destroy()
	End Sub

	''' <summary>
	''' Tells callers whether marker-pane refresh notifications will arrive. It is False when the
	''' version gate was not met or the registration threw.
	''' </summary>
	Friend Function f_HasMarkerPaneRefreshedEvent() As Boolean
		Return (m_EventMarkerPaneRefreshed IsNot Nothing)
	End Function

	''' <summary>
	''' Teardown order matters: every event is disabled first so no handler fires while fields are
	''' being cleared. Then the registrations, the external-document queue and the idle transaction
	''' are dropped, and finally the token is freed unconditionally in case a handler still held it.
	''' </summary>
	Friend Sub p_DestroyEvents()
		f_EnableDocumentEvents(False)
		f_EnableTopicEvents(False)
		f_EnableIdleEvents(False)

		p_DestroyEvent(m_EventIdle)
		p_DestroyEvent(m_EventDocActivated)
		p_DestroyEvent(m_EventDocClosing)
		p_DestroyEvent(m_EventSelectionChanged)
		p_DestroyEvent(m_EventBeforeObjectModified)
		p_DestroyEvent(m_EventAfterObjectModified)
		p_DestroyEvent(m_EventObjectAdded)
		p_DestroyEvent(m_EventObjectDeleted)
		p_DestroyEvent(m_EventMarkerPaneRefreshed)

		If (o_ExtDocQueue IsNot Nothing) Then
			o_ExtDocQueue.Destroy()
			o_ExtDocQueue = Nothing
		End If

		If (o_IdleTransaction IsNot Nothing) Then
			o_IdleTransaction.Destroy()
			o_IdleTransaction = Nothing
		End If

		p_ReleaseEventHandler()
	End Sub

	''' <summary>
	''' ByRef so that the caller's module field itself becomes Nothing after its registration is
	''' disabled. A field that is already Nothing is left alone.
	''' </summary>
	Private Sub p_DestroyEvent(ByRef m_Event As MindManager.Interop.Event)
		If (m_Event IsNot Nothing) Then
			m_Event.Enabled = False
			m_Event = Nothing
		End If
	End Sub

	Friend Sub p_EnableAllEvents(ByVal b_Enable As Boolean)
		f_EnableDocumentEvents(b_Enable)
		f_EnableTopicEvents(b_Enable)
		f_EnableIdleEvents(b_Enable)
	End Sub

	''' <summary>
	''' Suspend/Restore pair: the caller keeps the returned Boolean and hands it back later. The
	''' value is the OR of both previous states, so if only the activated event was on before
	''' suspension, restoring turns on both the activated and the closing events.
	''' </summary>
	Friend Sub p_SuspendDocumentEvents(ByRef b_Events As Boolean)
		b_Events = f_EnableDocumentEvents(False)
	End Sub

	Friend Sub p_RestoreDocumentEvents(ByRef b_Events As Boolean)
		f_EnableDocumentEvents(b_Events)
	End Sub

	''' <summary>
	''' Puts both document registrations into the same state and skips any that are Nothing. With
	''' neither registered it changes nothing and returns False.
	''' </summary>
	Private Function f_EnableDocumentEvents(ByVal b_Enable As Boolean) As Boolean
		' Returns True if the event was previously enabled.

		f_EnableDocumentEvents = False

		If (m_EventDocActivated IsNot Nothing) Then
			f_EnableDocumentEvents = f_EnableDocumentEvents Or m_EventDocActivated.Enabled
			m_EventDocActivated.Enabled = b_Enable
		End If

		If (m_EventDocClosing IsNot Nothing) Then
			f_EnableDocumentEvents = f_EnableDocumentEvents Or m_EventDocClosing.Enabled
			m_EventDocClosing.Enabled = b_Enable
		End If
	End Function

	Friend Sub p_SuspendTopicEvents(ByRef b_Events As Boolean)
		b_Events = f_EnableTopicEvents(False)
	End Sub

	Friend Sub p_RestoreTopicEvents(ByRef b_Events As Boolean)
		f_EnableTopicEvents(b_Events)
	End Sub

	''' <summary>
	''' Same OR-of-previous-state contract as f_EnableDocumentEvents, covering the before-modified,
	''' after-modified, added and deleted registrations. Restoring with True re-enables all four
	''' even if only one was on before.
	''' </summary>
	Private Function f_EnableTopicEvents(ByVal b_Enable As Boolean) As Boolean
		f_EnableTopicEvents = False

		If (m_EventBeforeObjectModified IsNot Nothing) Then
			f_EnableTopicEvents = f_EnableTopicEvents Or m_EventBeforeObjectModified.Enabled
			m_EventBeforeObjectModified.Enabled = b_Enable
		End If

		If (m_EventAfterObjectModified IsNot Nothing) Then
			f_EnableTopicEvents = f_EnableTopicEvents Or m_EventAfterObjectModified.Enabled
			m_EventAfterObjectModified.Enabled = b_Enable
		End If

		If (m_EventObjectAdded IsNot Nothing) Then
			f_EnableTopicEvents = f_EnableTopicEvents Or m_EventObjectAdded.Enabled
			m_EventObjectAdded.Enabled = b_Enable
		End If

		If (m_EventObjectDeleted IsNot Nothing) Then
			f_EnableTopicEvents = f_EnableTopicEvents Or m_EventObjectDeleted.Enabled
			m_EventObjectDeleted.Enabled = b_Enable
		End If
	End Function

	''' <summary>
	''' Friend, unlike the other two enable functions, so callers outside this module can pause idle
	''' processing. It returns the idle event's previous state, or False when the idle event was
	''' never registered.
	''' </summary>
	Friend Function f_EnableIdleEvents(ByVal b_Enable As Boolean) As Boolean
		f_EnableIdleEvents = False

		If (m_EventIdle IsNot Nothing) Then
			f_EnableIdleEvents = f_EnableIdleEvents Or m_EventIdle.Enabled
			m_EventIdle.Enabled = b_Enable
		End If
	End Function

	''' <summary>
	''' Single-slot guard shared by the document, idle and object handlers. aeh_None means free; any
	''' other value names the handler currently doing work. A handler that finds it taken skips its
	''' work, and most of them trace that they were blocked. The selection and marker-pane handlers
	''' do not use it.
	''' </summary>
	Private e_ActiveEventHandler As enumActiveEventHandlers = enumActiveEventHandlers.aeh_None

	Friend Enum enumActiveEventHandlers As Integer
		aeh_None
		aeh_Idle
		aeh_DocActivated
		aeh_DocClosing
		aeh_ObjectAdded
		aeh_ObjectDeleted
		aeh_BeforeObjectModified
		aeh_AfterObjectModified
	End Enum

	''' <summary>
	''' The enum member name printed here is what the "blocked by" traces report as the holder.
	''' </summary>
	Friend Function f_GetEventHandlerAsString() As String
		Return e_ActiveEventHandler.ToString()
	End Function

	Friend Function f_IsEventHandlerFree() As Boolean
		Return (e_ActiveEventHandler = enumActiveEventHandlers.aeh_None)
	End Function

	''' <summary>
	''' In this module it is called only right after f_IsEventHandlerFree returned True, so here it
	''' only ever replaces aeh_None.
	''' </summary>
	Friend Sub p_TakeEventHandler(ByVal e_NewHandler As enumActiveEventHandlers)
		' This version takes the event handler without regard for what event
		' handler is active.
		e_ActiveEventHandler = e_NewHandler
	End Sub

	''' <summary>
	''' Combines the free check and the take in one call; True means the caller now owns the token.
	''' </summary>
	Friend Function f_TakeEventHandler(ByVal e_NewHandler As enumActiveEventHandlers) As Boolean
		' This version takes the event handler only if no event handler
		' is currently registered.
		If (e_ActiveEventHandler = enumActiveEventHandlers.aeh_None) Then
			e_ActiveEventHandler = e_NewHandler
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Success paths in this module call it with no argument. Catch blocks pass their own value, so
	''' an exception does not clear a token held by a different handler.
	''' </summary>
	Friend Sub p_ReleaseEventHandler(Optional ByVal e_This As enumActiveEventHandlers = enumActiveEventHandlers.aeh_None)
		If (e_This = enumActiveEventHandlers.aeh_None) Then
			' Free the event handler no matter who's using it.
			e_ActiveEventHandler = enumActiveEventHandlers.aeh_None
		Else
			' Only free the event handler if the active handler matches the
			' incoming handler.
			If (e_ActiveEventHandler = e_This) Then
				e_ActiveEventHandler = enumActiveEventHandlers.aeh_None
			End If
		End If
	End Sub

	''' <summary>
	''' Turns the activated event's source into a Document. External documents are queued instead of
	''' activated because they may still be loading, and p_LoadExternalDocuments picks them up on a
	''' later idle tick. When f_ObjectToDocument yields Nothing, nothing happens, and exceptions are
	''' only traced.
	''' </summary>
	Friend Sub p_EventDocActivated_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventDocActivated.Fire
		Dim o_Document As Document

		Try
			If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "p_EventDocActivated_Fire()")
			End If

			o_Document = f_ObjectToDocument(pSource)

			If (o_Document IsNot Nothing) Then

				If (o_Document.ExternalDocument.IsExternal) Then
					o_ExtDocQueue.Add(o_Document)
				Else
					p_HandleDocumentActivation(o_Document)
				End If

				o_Document = Nothing
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "p_EventDocActivated_Fire(Catch) = "))

		End Try
	End Sub


	''' <summary>
	''' Activates only when the token is free. If another handler holds it, the activation is
	''' dropped, not retried. On failure the Catch releases only its own aeh_DocActivated token.
	''' </summary>
	Friend Sub p_HandleDocumentActivation(ByVal m_Document As Document)

		If (f_IsEventHandlerFree()) Then
			p_TakeEventHandler(enumActiveEventHandlers.aeh_DocActivated)
			Try

				p_ActivateDocument(m_Document)

				p_ReleaseEventHandler()

			Catch ex As System.Exception
				p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "p_HandleDocumentActivation(Catch) = "))
				p_ReleaseEventHandler(enumActiveEventHandlers.aeh_DocActivated)

			End Try
		End If
	End Sub

	''' <summary>
	''' Nothing is a no-op. A document that fails f_IsDocumentValid is not activated; instead the
	''' current map activation is cleared through DeactivateDocument.
	''' </summary>
	Friend Sub p_ActivateDocument(ByVal m_Document As Document)

		If (m_Document IsNot Nothing) Then

			If (f_IsDocumentValid(m_Document)) Then
				o_Maps.ActivateDocument(m_Document)

			Else
				o_Maps.DeactivateDocument()

			End If

		End If
	End Sub

#Region "External Document Handlers"
	''' <summary>
	''' Documents reported as external on activation that wait until the host finishes loading them.
	''' p_EventDocActivated_Fire fills it and p_LoadExternalDocuments drains it one entry at a time.
	''' </summary>
	Private o_ExtDocQueue As clsDocumentPile

	''' <summary>
	''' Scans the queue from index 1 and handles at most one document per call. Entries still
	''' loading are skipped, the first finished one is activated and removed, and an entry whose
	''' checks throw is removed with an error trace. Leaving the loop right after Remove means the
	''' loop never keeps indexing a pile that just shrank. Example: with queue [A loading, B
	''' loaded], only B is activated, and A waits for a later idle tick.
	''' </summary>
	Private Sub p_LoadExternalDocuments()
		Dim i As Integer
		Dim o_Document As Document
		Dim b_Result As Boolean
		Dim b_IsLoading As Boolean

		If (o_ExtDocQueue.Count > 0) Then
			For i = 1 To o_ExtDocQueue.Count
				o_Document = o_ExtDocQueue.Item(i)

				b_Result = True
				b_IsLoading = False
				Try
					' A document that fails f_IsDocumentValid, or is no longer external, keeps
					' b_IsLoading False. It therefore goes to p_ActivateDocument, which
					' deactivates the map when the document is invalid.
					If (f_IsDocumentValid(o_Document)) Then
						If (o_Document.ExternalDocument.IsExternal) Then
							b_IsLoading = o_Document.ExternalDocument.IsLoading
						End If
					End If
				Catch ex As Exception
					b_Result = False
				End Try

				If (b_Result = True) Then

					If (b_IsLoading = True) Then
						Continue For

					Else
						p_ActivateDocument(o_Document)
						o_ExtDocQueue.Remove(o_Document)
						Exit For

					End If
				Else
					' An exception while reading the document's state means it can no longer be
					' queried, so it is dropped from the queue instead of being retried on every
					' tick.
					p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "p_LoadExternalDocuments(): document out of scope, cancelling wait")
					o_ExtDocQueue.Remove(o_Document)
					Exit For

				End If
			Next

			o_Document = Nothing
		End If
	End Sub
#End Region

	''' <summary>
	''' Handles closing while holding the token as aeh_DocClosing: a valid document is removed from
	''' o_Maps, otherwise the current activation is cleared. If the token is busy, this handler does
	''' nothing with the close.
	''' </summary>
	Friend Sub p_EventDocClosing_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventDocClosing.Fire
		Dim o_Document As Document
		Dim i_DocCount As Integer = 0

		Try
			If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "p_EventDocClosing_Fire()")
			End If

			i_DocCount = Utilities.m_MindManager.Documents.Count()
			o_Document = f_ObjectToDocument(pSource)

			If (o_Document IsNot Nothing) Then

				If (f_IsEventHandlerFree()) Then
					p_TakeEventHandler(enumActiveEventHandlers.aeh_DocClosing)

					If (f_IsDocumentValid(o_Document)) Then
						o_Maps.RemoveDocument(o_Document)

					Else
						o_Maps.DeactivateDocument()
					End If

					p_ReleaseEventHandler()

				End If


				o_Document = Nothing
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "p_EventDocClosing_Fire(Catch) = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_DocClosing)

		End Try
	End Sub

	''' <summary>
	''' Each idle tick first polls f_UIReady until the host UI looks stable; the tick that sets
	''' b_UIReady does no other work. Later ticks create the options pane, activate at most one
	''' finished external document, and refresh the hot list pane when it has just become visible.
	''' They then run the active map's Idle through o_IdleTransaction.
	''' </summary>
	Friend Sub m_EventIdle_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventIdle.Fire

		Try
			If (f_IsEventHandlerFree()) Then
				p_TakeEventHandler(enumActiveEventHandlers.aeh_Idle)

				If (b_UIReady = False) Then
					b_UIReady = f_UIReady()

				Else
					'Create the options pane here because i cannot create it during the beginup time.  Someday the UI will be loaded before events.
					o_Options.CreateOptionsPane()

					p_LoadExternalDocuments()

					If (o_HotListPane.NewlyVisible()) Then
						o_HotListPane.UpdateMenuStrip()
						o_HotListPane.UpdateTreeView()
					End If

					' Map idle work runs only when a valid map exists and AssertIndexingStatus
					' returns False. The document passed to Execute is handed back to
					' p_IdleEventHandler.
					If (o_Maps.HasValidMap = True) Then
						If (o_Maps.AssertIndexingStatus() = False) Then
							o_IdleTransaction.Execute(o_Maps.ActiveMap.Document, AddressOf p_IdleEventHandler, False)
						End If
					End If
				End If

				p_ReleaseEventHandler()

			Else
				' A busy token is traced as an error naming its holder, so a token left held by
				' another handler shows up on every idle tick.
				p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "p_EventIdle_Fire() blocked by " & f_GetEventHandlerAsString)

			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventIdle_Fire(Catch) = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_Idle)

		End Try
	End Sub

	''' <summary>
	''' Callback for o_IdleTransaction.Execute. It ignores its document argument and idles whichever
	''' map is currently active.
	''' </summary>
	Private Sub p_IdleEventHandler(ByVal m_Document As Document)
		o_Maps.ActiveMap.Idle()
	End Sub

	''' <summary>
	''' State for f_UIReady. b_UIReady is never cleared in this module once set. i_UIItemsCount
	''' holds the last item count seen, and j_UIItemsTimer holds the tick time at which that count
	''' was first observed.
	''' </summary>
	Private b_UIReady As Boolean = False
	Private i_UIItemsCount As Integer = 0
	Private j_UIItemsTimer As Long = 0

	''' <summary>
	''' Counts ribbon tabs, groups and group controls, plus the sizes of the application menu and
	''' several host collections. The UI counts as ready when that total is positive and has stayed
	''' unchanged for at least 20,000,000 ticks, which is 2 seconds at 100 ns per tick. Any
	''' exception makes the count 0, so that poll reports not ready and leaves the stored count and
	''' timer untouched.
	''' </summary>
	Private Function f_UIReady() As Boolean
		Dim j_CurrentTime As Long = Date.Now().Ticks()
		Dim i_ItemsCount As Integer = 0

		Try
			With m_MindManager
				For Each o_RibbonTab As MindManager.Interop.RibbonTab In .Ribbon.Tabs
					i_ItemsCount = i_ItemsCount + 1
					For Each o_RibbonGroup As MindManager.Interop.RibbonGroup In o_RibbonTab.Groups
						i_ItemsCount = i_ItemsCount + 1

						i_ItemsCount = i_ItemsCount + o_RibbonGroup.GroupControls.Count
					Next
				Next

				i_ItemsCount = i_ItemsCount + .Ribbon.ApplicationMenu.MenuControls.Count()
				i_ItemsCount = i_ItemsCount + .BusinessTypeRegistry.Count()
				i_ItemsCount = i_ItemsCount + .ControlStripTypeRegistry.Count()
				i_ItemsCount = i_ItemsCount + .CustomMdiWindows.Count()
				i_ItemsCount = i_ItemsCount + .Events.Count()
				i_ItemsCount = i_ItemsCount + .TaskPanes.Count()
				i_ItemsCount = i_ItemsCount + .OptionPanes.Count()
				i_ItemsCount = i_ItemsCount + .Documents(True).Count()
			End With

		Catch ex As System.Exception
			i_ItemsCount = 0

		End Try

		f_UIReady = False

		' A new count restarts the stability timer. Example: 150 items at 0 s stores 150 and
		' starts timing; 150 again at 1 s is not ready; 152 at 1.5 s restarts the timer; 152 at
		' 3.6 s is ready. The first positive count always differs from the initial 0, so readiness
		' takes at least two polls.
		If ((i_ItemsCount > 0) And (i_ItemsCount <> i_UIItemsCount)) Then
			i_UIItemsCount = i_ItemsCount
			j_UIItemsTimer = j_CurrentTime

		ElseIf ((i_ItemsCount > 0) And (j_CurrentTime >= j_UIItemsTimer + 20000000)) Then
			f_UIReady = True

		End If
	End Function

	''' <summary>
	''' Acts only on after-time notifications. A new boundary counts as a change to its topic, and a
	''' new relationship as a change to each connected topic, so both are reported as a Before/After
	''' modification pair. Only a new topic itself is reported as tce_Added. The two-slot m_Topic
	''' array holds the up to two topics one event can yield, and i indexes the last filled slot.
	''' </summary>
	Friend Sub m_EventObjectAdded_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventObjectAdded.Fire
		Dim i As Integer
		Dim m_Topic(1) As Topic

		i = -1
		Try
			If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "m_EventObjectAdded_Fire() for " & pSource.GetType.ToString())
			End If

			If (time = MindManager.Interop.MmEventTime.mmEventTimeAfter) Then

				Dim o_DocObj As DocumentObject
				Dim b_Modified As Boolean

				o_DocObj = f_ObjectToDocumentObject(pSource)
				b_Modified = False

				If (o_DocObj IsNot Nothing) Then
					Select Case o_DocObj.Type
						Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectBoundary
							i = i + 1
							m_Topic(i) = CType(CType(pSource, Boundary).Topic, Topic)
							b_Modified = True

						Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectRelationship
							Dim m_Relationship As Relationship = CType(pSource, Relationship)
							b_Modified = True

							' Only relationship ends that are topics are collected. Two topic ends
							' leave i at 1, one leaves it at 0, and none leaves -1, in which case
							' nothing is notified.
							If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject1).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
								i = i + 1
								m_Topic(i) = CType(m_Relationship.ConnectedObject1, MindManager.Interop.Topic)
							End If

							If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject2).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
								i = i + 1
								m_Topic(i) = CType(m_Relationship.ConnectedObject2, MindManager.Interop.Topic)
							End If

							m_Relationship = Nothing

						Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic
							i = i + 1
							m_Topic(i) = CType(pSource, MindManager.Interop.Topic)

					End Select

					o_DocObj = Nothing
				End If

				' Notifications run only when the token is free. A busy token drops them with an
				' error trace, and an exception releases only aeh_ObjectAdded.
				If (i >= 0) Then
					If (f_IsEventHandlerFree()) Then
						p_TakeEventHandler(enumActiveEventHandlers.aeh_ObjectAdded)

						' Topics are drained from the highest index down. Only documents that
						' o_Maps already tracks are notified, so changes in untracked documents
						' are dropped.
						While (i >= 0)
							If (o_Maps.ContainsDocument(m_Topic(i).Document) = True) Then
								If (b_Modified = True) Then
									o_Maps.Map(m_Topic(i).Document).NotifyTopicChange(m_Topic(i), enumTopicChangeNotifications.tce_BeforeModified)
									o_Maps.Map(m_Topic(i).Document).NotifyTopicChange(m_Topic(i), enumTopicChangeNotifications.tce_AfterModified)
								Else
									o_Maps.Map(m_Topic(i).Document).NotifyTopicChange(m_Topic(i), enumTopicChangeNotifications.tce_Added)
								End If
							End If

							m_Topic(i) = Nothing
							i = i - 1
						End While

						p_ReleaseEventHandler()
					Else
						p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "m_EventObjectAdded_Fire() blocked by " & f_GetEventHandlerAsString)
					End If
				End If
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventObjectAdded_Fire(Catch) = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_ObjectAdded)

		End Try

		' Clearing both slots after the Try releases the topic references whether or not the
		' notifications completed.
		m_Topic(0) = Nothing
		m_Topic(1) = Nothing
	End Sub

	''' <summary>
	''' Acts only on before-time notifications, while the object still exists. Boundaries and
	''' relationships go to NotifyObjectChange and topics to NotifyTopicChange, both as tce_Deleted.
	''' </summary>
	Friend Sub m_EventObjectDeleted_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventObjectDeleted.Fire

		Try
			If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "m_EventObjectDeleted_Fire() for " & pSource.GetType.ToString())
			End If

			If (time = MindManager.Interop.MmEventTime.mmEventTimeBefore) Then
				' This runs before the token check, so the before-modified registration stays off
				' even when the delete itself is blocked. m_EventAfterObjectModified_Fire turns it
				' back on the next time it reports at least one topic.
				m_EventBeforeObjectModified.Enabled = False

				If (f_IsEventHandlerFree()) Then
					p_TakeEventHandler(enumActiveEventHandlers.aeh_ObjectDeleted)
					Dim o_DocObj As DocumentObject = f_ObjectToDocumentObject(pSource)

					If (o_DocObj IsNot Nothing) Then
						Select Case o_DocObj.Type
							Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectBoundary, MindManager.Interop.MmDocumentObjectType.mmDocumentObjectRelationship
								o_Maps.Map(o_DocObj.Document).NotifyObjectChange(o_DocObj, enumTopicChangeNotifications.tce_Deleted)

							Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic
								Dim m_Topic As Topic = CType(pSource, Topic)
								o_Maps.Map(m_Topic.Document).NotifyTopicChange(m_Topic, enumTopicChangeNotifications.tce_Deleted)
								m_Topic = Nothing

						End Select

						If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
							p_Trace(clsTracePane.enumTraceLevel.trl_Events, f_Format("m_EventObjectDeleted_Fire() for %1%", o_DocObj.Type.ToString(), "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"))
						End If

						o_DocObj = Nothing
					End If

					p_ReleaseEventHandler()
				Else
					p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "m_EventObjectDeleted_Fire() blocked by " & f_GetEventHandlerAsString)
				End If
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventObjectDeleted_Fire(Catch) = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_ObjectDeleted)

		End Try
	End Sub

	''' <summary>
	''' Collects the topics affected by a pending modification. A relationship contributes each
	''' topic end and a topic contributes itself; other object types yield none and notify nothing.
	''' When pSource is not a document object, pExtra is checked for a map marker group, which is
	''' only traced. The f_Random tag lets the raw, blocked and error traces of one call be matched.
	''' </summary>
	Friend Sub m_EventBeforeObjectModified_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventBeforeObjectModified.Fire
		Dim i As Integer
		Dim m_Thread As String = f_Random()
		Dim m_DocObj As DocumentObject = f_ObjectToDocumentObject(pSource)
		Dim m_Topic(1) As Topic

		i = -1
		Try
			If (f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "Raw m_EventBeforeObjectModified_Fire(" & m_Thread & ") for " & pSource.GetType.ToString)
			End If

			If (m_DocObj IsNot Nothing) Then
				Select Case m_DocObj.Type
					Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectRelationship
						Dim m_Relationship As Relationship = CType(pSource, Relationship)

						If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject1).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
							i = i + 1
							m_Topic(i) = CType(m_Relationship.ConnectedObject1, MindManager.Interop.Topic)
						End If

						If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject2).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
							i = i + 1
							m_Topic(i) = CType(m_Relationship.ConnectedObject2, MindManager.Interop.Topic)
						End If

						m_Relationship = Nothing

					Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic
						i = i + 1
						m_Topic(i) = CType(pSource, MindManager.Interop.Topic)

				End Select

				m_DocObj = Nothing

				If (i >= 0) Then
					If (f_IsEventHandlerFree()) Then
						p_TakeEventHandler(enumActiveEventHandlers.aeh_BeforeObjectModified)

						While (i >= 0)
							If (o_Maps.ContainsDocument(m_Topic(i).Document) = True) Then
								o_Maps.Map(m_Topic(i).Document).NotifyTopicChange(m_Topic(i), enumTopicChangeNotifications.tce_BeforeModified)
							End If

							i = i - 1
						End While

						p_ReleaseEventHandler()
					Else
						p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "Blocked m_EventBeforeObjectModified_Fire(" & m_Thread & ") by " & f_GetEventHandlerAsString)
					End If
				End If

			Else
				Dim o_MapMarkerGroup As MindManager.Interop.MapMarkerGroup = Nothing

				If (f_ObjectToMapMarkerGroup(pExtra, o_MapMarkerGroup) = True) Then
					p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Map Marker Group " & o_MapMarkerGroup.Name & " before-modification event fired")
				End If

			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventBeforeObjectModified_Fire(" & m_Thread & ") Catch = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_BeforeObjectModified)

		End Try

		m_Topic(0) = Nothing
		m_Topic(1) = Nothing
	End Sub

	''' <summary>
	''' After-time counterpart of the before-modified handler, with the same topic collection.
	''' Whenever at least one topic was found, it re-enables the before-modified registration that
	''' m_EventObjectDeleted_Fire switched off. This happens even when the token is busy and the
	''' notifications themselves are skipped.
	''' </summary>
	Friend Sub m_EventAfterObjectModified_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventAfterObjectModified.Fire
		Dim i As Integer
		Dim m_DocObj As DocumentObject = f_ObjectToDocumentObject(pSource)
		Dim m_Topic(1) As Topic
		' Read once, so the per-topic trace inside the loop does not query the watch flag on each
		' pass.
		Dim b_TraceEvents As Boolean = f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)

		i = -1
		Try
			If (b_TraceEvents) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "Raw m_EventAfterObjectModified_Fire() for " & pSource.GetType.ToString)
			End If

			If (m_DocObj IsNot Nothing) Then
				Select Case m_DocObj.Type
					Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectRelationship
						Dim m_Relationship As Relationship = CType(pSource, Relationship)

						If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject1).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
							i = i + 1
							m_Topic(i) = CType(m_Relationship.ConnectedObject1, MindManager.Interop.Topic)
						End If

						If (f_ObjectToDocumentObject(m_Relationship.ConnectedObject2).Type = MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic) Then
							i = i + 1
							m_Topic(i) = CType(m_Relationship.ConnectedObject2, MindManager.Interop.Topic)
						End If

						m_Relationship = Nothing

					Case MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTopic
						i = i + 1
						m_Topic(i) = CType(pSource, MindManager.Interop.Topic)

				End Select

				m_DocObj = Nothing
			End If

			If (i >= 0) Then
				m_EventBeforeObjectModified.Enabled = True

				If (f_IsEventHandlerFree()) Then
					p_TakeEventHandler(enumActiveEventHandlers.aeh_AfterObjectModified)

					While (i >= 0)
						If (b_TraceEvents) Then
							p_Trace(clsTracePane.enumTraceLevel.trl_Events, "Topic m_EventAfterObjectModified_Fire(Time=" & time.ToString() & ") for topic " & f_Quote(f_CleanTopicText(m_Topic(i).Text)))
						End If

						If (o_Maps.ContainsDocument(m_Topic(i).Document) = True) Then
							o_Maps.Map(m_Topic(i).Document).NotifyTopicChange(m_Topic(i), enumTopicChangeNotifications.tce_AfterModified)
						End If

						i = i - 1
					End While

					p_ReleaseEventHandler()
				Else
					p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, "Blocked m_EventAfterObjectModified_Fire() by " & f_GetEventHandlerAsString)
				End If
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventAfterObjectModified_Fire() Catch = "))
			p_ReleaseEventHandler(enumActiveEventHandlers.aeh_AfterObjectModified)

		End Try

		m_Topic(0) = Nothing
		m_Topic(1) = Nothing
	End Sub

	''' <summary>
	''' Forwards selection changes to the tracked map of the source document without taking the
	''' token, so it runs even while another handler holds it. Untracked documents and sources that
	''' are not documents are ignored.
	''' </summary>
	Private Sub m_EventSelectionChanged_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventSelectionChanged.Fire
		Dim b_TraceEvents As Boolean = f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)
		Dim m_Document As Document = f_ObjectToDocument(pSource)

		Try
			If (b_TraceEvents) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "m_EventSelectionChanged_Fire() on " & pSource.GetType.ToString)
			End If

			If (m_Document IsNot Nothing) Then
				If (o_Maps.ContainsDocument(m_Document) = True) Then
					o_Maps.Map(m_Document).NotifySelectionChange()
				End If
			End If

		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventSelectionChanged_Fire(Catch) = "))

		End Try

		m_Document = Nothing
	End Sub

	''' <summary>
	''' Flags the active document's map so its marker set is treated as changed. Like the selection
	''' handler, it does not use the token. It can fire only when the version gate in p_CreateEvents
	''' allowed the registration.
	''' </summary>
	Private Sub m_EventMarkerPaneRefreshed_Fire(
		ByVal eventFlag As Integer,
		ByVal time As MindManager.Interop.MmEventTime,
		ByVal pSource As Object,
		ByRef pExtra As Object
	) Handles m_EventMarkerPaneRefreshed.Fire
		Dim b_TraceEvents As Boolean = f_WatchFlag(clsTracePane.enumWatchFlags.twf_Events)
		Dim m_Document As Document = Nothing
		'Banking on the fact that only one task pane at a time is available for resizing in MM and that if the markers pane is resized its markers pane is about to be refreshed.

		Try
			If (b_TraceEvents) Then
				p_Trace(clsTracePane.enumTraceLevel.trl_Events, "m_EventMarkerPaneRefreshed_Fire()")
			End If

			If (o_Maps.ContainsDocument(m_MindManager.ActiveDocument) = True) Then
				o_Maps.Map(m_MindManager.ActiveDocument).MarkerSetChanged = True
			End If
		Catch ex As System.Exception
			p_Trace(clsTracePane.enumTraceLevel.trl_ERROR, f_GetExceptionText(ex, "m_EventMarkerPaneRefreshed_Fire(Catch) = "))
		End Try

		m_Document = Nothing
	End Sub

#End Region

End Module
