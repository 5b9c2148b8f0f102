' Exposes the add-in to the host as a COM class with a fixed GUID and ProgId, forwarding each
' IDTExtensibility2 lifecycle callback unchanged to a matching p_ procedure that does the actual
' work.
Option Strict On
Option Explicit On

Imports Extensibility
Imports System.Runtime.InteropServices
Imports Elnerex.MindManager.Interop
Imports Microsoft.Win32

''' <summary>
''' The ProgId literal equals T_AddinProgIDBase followed by T_AddInProgIDSuffix, so changing one
''' without the other leaves them out of step.
''' </summary>
<GuidAttribute("2986FC9B-B2F4-4ce5-BFE5-FB18EF797B8A"), ProgId("Elnerex.MmPowerMarkers.1")> Public Class Connect
	Implements IDTExtensibility2

	Public Const T_AddinProgIDBase As String = "Elnerex.MmPowerMarkers"
	Public Const T_AddInProgIDSuffix As String = ".1"

	''' <summary>
	''' Setup runs inside p_OnConnection; its exceptions are caught and traced there rather than
	''' reaching the host.
	''' </summary>
	Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
		p_OnConnection(application, connectMode, addInInst, custom)
	End Sub

	Sub OnAddInsUpdate(ByRef custom As System.Array) Implements IDTExtensibility2.OnAddInsUpdate
		p_OnAddInsUpdate(custom)
	End Sub

	Sub OnStartupComplete(ByRef custom As System.Array) Implements IDTExtensibility2.OnStartupComplete
		p_OnStartupComplete(custom)
	End Sub

	''' <summary>
	''' Teardown releases events, ribbon groups and shared objects, then clears the host reference.
	''' </summary>
	Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
		p_OnDisconnection(RemoveMode, custom)
	End Sub

	Sub OnBeginShutdown(ByRef custom As System.Array) Implements IDTExtensibility2.OnBeginShutdown
		p_OnBeginShutdown(custom)
	End Sub
End Class
