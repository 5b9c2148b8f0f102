Imports MM = Elnerex.MindManager.Interop
Imports Microsoft.Win32

' The add-in keeps its state in modules, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host for one test: an in-memory application with one map, and the add-in connected
''' to it through Connect, as the host program connects it.
''' </summary>
Friend NotInheritable Class AddInHost
    Implements IDisposable

    Friend Const OptionsKey As String = "Software\Elnerex\MindManager\10\AddIns\Elnerex.MmPowerMarkers.1\Options"
    Friend Const DebugTabUri As String = "http://www.elnerex.com/MindManager/Ribbon/2007/DebugDraftTab"

    ' The add-in judges the host's UI ready once it has stayed the same for two seconds; after
    ' that it stays ready for the process.
    Private Shared b_UIReady As Boolean = False

    Friend ReadOnly App As MM.Application
    Friend ReadOnly Map As MM.Document
    Private ReadOnly o_AddIn As Extensibility.IDTExtensibility2 = New Elnerex.PowerMarkersAddin.Connect()

    Friend Sub New(ByVal b_TrialExpired As Boolean, ByVal p_Setup As Action(Of MM.Document), _
                   Optional ByVal b_DebugTab As Boolean = False, Optional ByVal b_KeepOptions As Boolean = False)
        If Not b_KeepOptions Then Registry.CurrentUser.DeleteSubKeyTree(OptionsKey, False)
        App = New MM.Application(MM.MmEdition.mm_Professional)
        App.TrialExpired = b_TrialExpired
        If b_DebugTab Then App.Ribbon.Tabs.Add(3, "Debug", DebugTabUri)
        Map = App.NewDocument("Project")
        If p_Setup IsNot Nothing Then p_Setup(Map)
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, a_Custom)
        o_AddIn.OnStartupComplete(a_Custom)
    End Sub

    ''' <summary>Fires the host's idle event, after waiting the first time until the add-in finds the UI ready.</summary>
    Friend Sub Idle(Optional ByVal i_Times As Integer = 1)
        If Not b_UIReady Then
            FireIdle()
            Threading.Thread.Sleep(2100)
            FireIdle()
            b_UIReady = True
        End If
        For i As Integer = 1 To i_Times
            FireIdle()
        Next
    End Sub

    Private Sub FireIdle()
        App.Events.FireUserInterfaceEvent(1, MM.MmEventTime.mmEventTimeAfter, App)
        Application.DoEvents()
    End Sub

    ''' <summary>The pane's content: the add-in's form, found by the window handle it gave the pane.</summary>
    Friend Function PaneForm(ByVal s_Caption As String) As Form
        For Each o_Pane As MM.TaskPane In App.TaskPanes
            If o_Pane.Caption = s_Caption Then Return CType(Control.FromHandle(New IntPtr(o_Pane.hWnd)), Form)
        Next
        Return Nothing
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal o_Parent As Control, ByVal s_Name As String) As T
        Return CType(o_Parent.Controls.Find(s_Name, True)(0), T)
    End Function

    Friend Function IsEnabled(ByVal i_Command As Integer) As Boolean
        Dim b_Enabled, b_Checked As Boolean
        App.Commands(i_Command).QueryState(b_Enabled, b_Checked)
        Return b_Enabled
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnBeginShutdown(a_Custom)
        o_AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, a_Custom)
    End Sub

End Class
