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
                   Optional ByVal b_DebugTab As Boolean = False, Optional ByVal b_KeepOptions As Boolean = False, _
                   Optional ByVal s_Version As String = "10.1.162")
        If Not b_KeepOptions Then Registry.CurrentUser.DeleteSubKeyTree(OptionsKey, False)
        App = New MM.Application(MM.MmEdition.mm_Professional)
        App.TrialExpired = b_TrialExpired
        ' The add-in keeps the host's version for the process once read: it forgets it here.
        App.Version = s_Version
        GetType(Elnerex.PowerMarkersAddin.Connect).Assembly.GetType("Elnerex.PowerMarkersAddin.Utilities") _
            .GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static) _
            .First(Function(f) f.Name.EndsWith("$s_MMVersion")).SetValue(Nothing, "")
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

    ''' <summary>The open options page: the host's pane window that holds the add-in's form.</summary>
    Friend Shared Function OptionsForm() As Form
        For Each o_Window As Form In Application.OpenForms
            If o_Window.Controls.Count > 0 AndAlso o_Window.Controls(0).Name = "frmOptions" Then Return CType(o_Window.Controls(0), Form)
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

    Friend Function Topic(ByVal s_Text As String) As MM.Topic
        Return Map.Range().Cast(Of MM.Topic).First(Function(t) t.Text = s_Text)
    End Function

    ''' <summary>The host's notice of an edited topic: the modified event, before and after.</summary>
    Friend Sub Modified(ByVal m_Topic As MM.Topic)
        App.Events.FireDocumentEvent(4, MM.MmEventTime.mmEventTimeBefore, m_Topic)
        App.Events.FireDocumentEvent(4, MM.MmEventTime.mmEventTimeAfter, m_Topic)
    End Sub

    ''' <summary>The hot list's tree as "group/marker/topic" lines.</summary>
    Friend Function HotList() As String()
        Dim o_Lines As New List(Of String)
        ' The map's tree joins the pane when the pane first shows it.
        If HotListTree() Is Nothing Then Return o_Lines.ToArray()
        For Each o_Group As TreeNode In HotListTree().Nodes
            For Each o_Marker As TreeNode In o_Group.Nodes
                For Each o_Topic As TreeNode In o_Marker.Nodes
                    o_Lines.Add(o_Group.Text & "/" & o_Marker.Text & "/" & o_Topic.Text)
                Next
            Next
        Next
        Return o_Lines.ToArray()
    End Function

    Friend Function HotListTree() As TreeView
        Return PaneForm("Power Markers").Controls.OfType(Of TreeView)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs p_Act on each open window, every tenth of a second, while the caller's modal dialogs
    ''' are up; p_Act answers the one it knows. It runs posted, so that a dialog it opens can be
    ''' answered in turn, and once at a time for each window. Dispose the timer when the dialogs
    ''' are done.
    ''' </summary>
    Friend Shared Function Answer(ByVal p_Act As Action(Of Form)) As Timer
        Dim o_Timer As New Timer With {.Interval = 100}
        Dim o_Busy As New HashSet(Of Form)
        AddHandler o_Timer.Tick, Sub()
                                     For Each o_Form As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                         If o_Busy.Add(o_Form) Then o_Form.BeginInvoke(Sub()
                                                                                          p_Act(o_Form)
                                                                                          o_Busy.Remove(o_Form)
                                                                                      End Sub)
                                     Next
                                 End Sub
        o_Timer.Start()
        Return o_Timer
    End Function

    ''' <summary>Clicks the button with the text on a message box.</summary>
    Friend Shared Sub Press(ByVal o_Form As Form, ByVal s_Button As String)
        For Each o_Button As Button In o_Form.Controls.OfType(Of Button)()
            If o_Button.Text = s_Button Then o_Button.PerformClick() : Exit Sub
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnBeginShutdown(a_Custom)
        o_AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, a_Custom)
    End Sub

End Class
