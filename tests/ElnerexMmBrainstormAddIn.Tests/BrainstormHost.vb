Imports MM = Elnerex.MindManager.Interop

' The add-in keeps its deck, branch sets and application in modules, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host for one test: an in-memory application with one map, its local data in a fresh
''' folder, and the add-in connected to it through Connect, as the host program connects it.
''' </summary>
Friend NotInheritable Class BrainstormHost
    Implements IDisposable

    Friend ReadOnly App As MM.Application
    Friend ReadOnly Map As MM.Document
    Friend ReadOnly LocalData As String = Path.Combine(Path.GetTempPath(), "brainstorm-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly o_AddIn As Extensibility.IDTExtensibility2 = New Elnerex.MmBrainstormAddIn.Connect()
    Private b_Shutdown As Boolean = False

    Friend Sub New(ByVal b_TrialExpired As Boolean)
        App = New MM.Application(MM.MmEdition.mm_Professional)
        App.TrialExpired = b_TrialExpired
        App.SetPath(MM.MmDirectory.mmDirLocalData, LocalData)
        Map = App.NewDocument("Launch")
        ' As in a newly started host, the card deck starts unchanged.
        GetType(Elnerex.MmBrainstormAddIn.Connect).Assembly.GetType("Elnerex.MmBrainstormAddIn.mdlMapAPI") _
            .GetField("deckchanged").SetValue(Nothing, False)
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, a_Custom)
        o_AddIn.OnStartupComplete(a_Custom)
    End Sub

    Friend Function Command(ByVal s_Name As String) As MM.Command
        Return App.Commands.Cast(Of MM.Command)().First(Function(c) c.Name = s_Name)
    End Function

    Friend Function IsEnabled(ByVal s_Name As String) As Boolean
        Dim b_Enabled, b_Checked As Boolean
        Command(s_Name).QueryState(b_Enabled, b_Checked)
        Return b_Enabled
    End Function

    ''' <summary>The pane's content, the add-in's main form, shown by the brainstorm command.</summary>
    Friend Function ShowPane() As Form
        Assert.True(Command("brainstorm").PerformClick())
        Application.DoEvents()
        Return CType(Control.FromHandle(New IntPtr(App.TaskPanes(1).hWnd)), Form)
    End Function

    ''' <summary>The open window of the type, e.g. a dialog the add-in shows.</summary>
    Friend Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last(Function(f) f.Visible)
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal o_Parent As Control, ByVal s_Name As String) As T
        Return CType(o_Parent.Controls.Find(s_Name, True)(0), T)
    End Function

    Friend Shared Sub Click(ByVal o_Parent As Control, ByVal s_Button As String)
        Find(Of Button)(o_Parent, s_Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs p_Open, which shows a modal dialog of type T, and answers the dialog with p_Answer from
    ''' a timer that ticks inside the dialog's message loop.
    ''' </summary>
    Friend Shared Sub WithDialog(Of T As Form)(ByVal p_Open As Action, ByVal p_Answer As Action(Of T))
        Dim o_Timer As New Timer With {.Interval = 50}
        AddHandler o_Timer.Tick, Sub()
                                     Dim o_Dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                     If o_Dialog Is Nothing Then Exit Sub
                                     o_Timer.Stop()
                                     p_Answer(o_Dialog)
                                 End Sub
        o_Timer.Start()
        p_Open()
        o_Timer.Dispose()
    End Sub

    ''' <summary>
    ''' The host shutting down: the add-in saves a changed card deck. OnDisconnection is left out,
    ''' because its Marshal.ReleaseComObject calls need COM objects, which the stand-in's are not.
    ''' </summary>
    Friend Sub Shutdown()
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnBeginShutdown(a_Custom)
        b_Shutdown = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not b_Shutdown Then Shutdown()
        For Each o_Form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            o_Form.Dispose()
        Next
        If Directory.Exists(LocalData) Then Directory.Delete(LocalData, True)
    End Sub

End Class
