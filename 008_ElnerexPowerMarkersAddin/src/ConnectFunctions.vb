Option Explicit On
Option Strict On

Imports Elnerex.MindManager.Interop
Imports Extensibility
Imports Microsoft.Win32

Friend Module ConnectFunctions

	Private o_AddInInstance As Object

	Sub p_OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array)

		Dim o_Key As RegistryKey = Nothing
		Dim s_Log As String = ""
		' Messages before options exist are collected in s_Log and handed to the clsOptions
		' constructor. Later steps log through p_Trace instead.
		Dim s_Msg As String = "Power Markers Connect.OnConnection() started " & f_ElapsedTicks()
		s_Log &= s_Msg

		Try

			'Save the reference to MindManager and initialise Power Markers
			m_MindManager = CType(application, Elnerex.MindManager.Interop.Application)
			p_SetMyLanguage()
			' Held until OnDisconnection sets it back to Nothing.
			o_AddInInstance = addInInst

			'	Although this mechanism works for multiple MM instances, because the static variables hold values from the first instance of MM to load PM for the running instance they are INCORRECT if
			'	PM loads at startup for the first instance, and is then loaded for another instance. This could be fixed by using dimmed static variables for the running instances but that is a redesign.
			'	There is 1 single instance of PM Addin running, even if multiple MindManager instances are running. It connects to MM:
			'		OnConnection when only the first MM instance is loaded
			'		OnConnection when the second MM instance is loaded
			'		When in the Addin's MM Ribbon tab, Add-ins toolbar, changing the active instance of MM fires the Connect's OnBeginShutdown event, and OnDisconnection event. The first event 
			'			could be used to record when shutting down has been triggered. Using a flag to decide whether to disconnect would allow the Window_DocumentActivated event to be trapped,
			'			important for the open maps events
			'	-	To make PM work for multiple MM instances, MM doesn't destroy and reconnect the addin by firing now unneeded OnBeginShutdown, OnDisconnection,
			'		OnConnection events. The addin needs to handle events when either instance of MM is active.
			'	-	It might be easier to either to prevent PM loading for secondary instances of MM, or prompt user whether to load PM for the second instance then control whether the second MM instance
			'		is disconnected or not by a flag
			o_Options = New clsOptions(s_Log)

			s_Msg = "Power Markers Options initialised " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			' These environment lines use trl_Normal, while the progress lines below use
			' trl_Debug.
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "Windows version: " & f_GetWinVersion(), False)
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "Windows language: " & f_GetWindowsLanguageName(), False)
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "PowerMarkers " & f_GetPMBuild() & " for MindManager v" & f_GetMMTargetVersion(), False)
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "MindManager edition: " & f_GetMMEdition() & ", v" & f_VersionToDouble(f_GetMMVersion()).ToString, False)
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "MindManager language: " & f_GetMMLanguage(), False)
			p_Trace(clsTracePane.enumTraceLevel.trl_Normal, "MindManager Object Model v" & f_VersionToDouble(f_GetMMOMVersion()).ToString, False)

			o_clsOverwrite = New clsOverwrite
			s_Msg = "Power Markers Overwrite permission form class created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			o_clsCompatibility = New clsCompatibility
			s_Msg = "Power Markers Compatibility warning form class created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			o_clsDatePicker = New clsDatePicker
			s_Msg = "Power Markers Date Picker form created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			'Create the custom tabs
			p_InitialiseRibbon()
			s_Msg = "Power Markers Tab groups created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			'Create the hotlist task pane
			o_HotListPane = New clsHotListPane
			o_HotListPane.Activated = True
			s_Msg = "Power Markers Hotlist Task Pane created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			'Create any active legends
			If o_Options.HasActiveLegends Then
				o_ActiveLegends = New clsActiveLegends
				s_Msg = "Power Markers Active Legends created OK " & f_ElapsedTicks()
				p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)
			End If

			'Connect Power Markers events
			p_CreateEvents()
			s_Msg = "Power Markers Events registered " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			'Create the collection of maps
			o_Maps = New clsMaps
			s_Msg = "Power Markers Maps collection created OK " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

			'Load any existing maps
			o_Maps.Load()
			s_Msg = "Power Markers existing maps loaded " & f_ElapsedTicks()
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

		Catch e As Exception
			p_HandleError("During MmPowerMarkersAddin.Connect.OnConnection()", "", e)
		End Try

		s_Msg = "Power Markers Connect.OnConnection() completed " & f_ElapsedTicks()
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, s_Msg, False)

	End Sub

	''' <summary>
	''' Only traces entry and exit. No work is done on add-in updates.
	''' </summary>
	Sub p_OnAddInsUpdate(ByRef custom As System.Array)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnAddInsUpdate() started", False)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnAddInsUpdate() ended", False)
	End Sub

	''' <summary>
	''' Only traces entry and exit. All setup happens in p_OnConnection.
	''' </summary>
	Sub p_OnStartupComplete(ByRef custom As System.Array)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnStartupComplete() started", False)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnStartupComplete() ended", False)
	End Sub

	''' <summary>
	''' Events are released first, before the ribbon groups and objects below are destroyed.
	''' </summary>
	Sub p_OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array)

		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Started", False)

		'	Release the events
		p_DestroyEvents()
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Events destroyed", False)

		'	Remove the tabs
		p_DestroyHostTab()
		p_DestroyDebugTab()
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): PowerMarkers groups in MM tabs destroyed", False)

		'	Release objects
		If Not o_clsOverwrite Is Nothing Then
			o_clsOverwrite.Destroy()
			o_clsOverwrite = Nothing
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Overwrite permissions form destroyed", False)
		End If

		If Not o_clsCompatibility Is Nothing Then
			o_clsCompatibility.Destroy()
			o_clsCompatibility = Nothing
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Compatibility warning form destroyed", False)
		End If

		If Not o_clsDatePicker Is Nothing Then
			o_clsDatePicker.Destroy()
			o_clsDatePicker = Nothing
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Date picker form destroyed", False)
		End If

		If Not o_ActiveLegends Is Nothing Then
			o_ActiveLegends.Destroy()
			o_ActiveLegends = Nothing
			p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnDisconnection(): Active Legends destroyed", False)
		End If

		' No step after this point calls p_Trace.
		If Not o_Trace Is Nothing Then
			o_Trace.Destroy()
			o_Trace = Nothing
		End If

		If Not o_HotListPane Is Nothing Then
			o_HotListPane.Destroy()
			o_HotListPane = Nothing
		End If

		If Not o_Maps Is Nothing Then
			o_Maps.Destroy()
			o_Maps = Nothing
		End If

		If Not o_Options Is Nothing Then
			o_Options.Destroy()
			o_Options = Nothing
		End If

		p_DestroyCalendar()

		' Clearing the host and add-in references, then forcing a collection, lets their COM
		' wrappers be released before disconnection returns.
		m_MindManager = Nothing
		o_AddInInstance = Nothing

		GC.Collect()
	End Sub

	''' <summary>
	''' Only traces entry and exit. Cleanup is done in p_OnDisconnection.
	''' </summary>
	Sub p_OnBeginShutdown(ByRef custom As System.Array)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnBeginShutdown() started", False)
		p_Trace(clsTracePane.enumTraceLevel.trl_Debug, "Connect.OnBeginShutdown() ended", False)
	End Sub

End Module
