Imports MM = Elnerex.MindManager.Interop

' The add-in keeps the application in a module, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the host for one test: an in-memory application with one map (Plan: Alpha, Beta, Gamma),
''' and the add-in connected to it through Connect, as the host program connects it.
''' </summary>
Friend NotInheritable Class AddInHost
    Implements IDisposable

    Friend Const ViewData As String = "http://www.realize.se/schemas/viewdata/"
    Friend Const TopicData As String = "http://www.realize.se/schemas/topicdata/"

    Friend ReadOnly App As MM.Application
    Friend ReadOnly Map As MM.Document
    Private ReadOnly o_AddIn As Extensibility.IDTExtensibility2 = New Elnerex.MmAnalyticViewsAddIn.Connect()

    Friend Sub New(ByVal e_Edition As MM.MmEdition, Optional ByVal p_Setup As Action(Of AddInHost) = Nothing)
        App = New MM.Application(e_Edition)
        Map = App.NewDocument("Plan")
        For Each s_Text As String In {"Alpha", "Beta", "Gamma"}
            Map.CentralTopic.AddSubTopic(s_Text)
        Next
        If p_Setup IsNot Nothing Then p_Setup(Me)
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, a_Custom)
        o_AddIn.OnStartupComplete(a_Custom)
    End Sub

    ''' <summary>Saves a view in slot i_Slot the way the add-in stores it, and the end marker after it.</summary>
    Friend Sub SaveView(ByVal i_Slot As Integer, ByVal s_Name As String, ByVal s_XName As String, ByVal s_YName As String)
        With Map.CentralTopic.Attributes(ViewData & i_Slot)
            .SetAttributeValue("analyticsname", s_Name)
            .SetAttributeValue("analyticsx", s_XName & ",,,True")
            .SetAttributeValue("analyticsy", s_YName & ",,,True")
        End With
        Map.CentralTopic.Attributes(ViewData & (i_Slot + 1)).SetAttributeValue("analyticsname", "@@notfound@@")
    End Sub

    Friend Sub Place(ByVal s_Topic As String, ByVal i_Slot As Integer, ByVal s_Coord As String)
        Topic(s_Topic).Attributes(TopicData & i_Slot).SetAttributeValue("analyticscoord", s_Coord)
        Topic(s_Topic).Attributes(TopicData & i_Slot).SetAttributeValue("analyticsstatus", "inuse")
    End Sub

    Friend Function Topic(ByVal s_Text As String) As MM.Topic
        Return Map.Range().Cast(Of MM.Topic).First(Function(t) t.Text = s_Text)
    End Function

    Friend Function Attr(ByVal s_Topic As String, ByVal s_Namespace As String, ByVal s_Name As String) As String
        Return Topic(s_Topic).Attributes(s_Namespace).GetAttributeValue(s_Name)
    End Function

    Friend Sub SelectTopics(ByVal ParamArray s_Texts() As String)
        Map.Selection.RemoveAll()
        For Each s_Text As String In s_Texts
            Map.Selection.Add(Topic(s_Text))
        Next
    End Sub

    Friend Function IsEnabled(ByVal i_Command As Integer) As Boolean
        Dim b_Enabled, b_Checked As Boolean
        App.Commands(i_Command).QueryState(b_Enabled, b_Checked)
        Return b_Enabled
    End Function

    Friend Function Click(ByVal i_Command As Integer) As Boolean
        Click = App.Commands(i_Command).PerformClick()
        Application.DoEvents()
    End Function

    ''' <summary>The host's event for a map that gains focus, before and after.</summary>
    Friend Sub Activate()
        App.Events.FireDocumentEvent(MM.MmEventType.mmEventWindowActivate_, MM.MmEventTime.mmEventTimeBefore, Map)
        App.Events.FireDocumentEvent(MM.MmEventType.mmEventWindowActivate_, MM.MmEventTime.mmEventTimeAfter, Map)
    End Sub

    ''' <summary>Answers the next input box with the text, or cancels it for Nothing.</summary>
    Friend Shared Sub Answer(ByVal s_Text As String)
        Dim o_Timer As New Timer With {.Interval = 50}
        AddHandler o_Timer.Tick, _
            Sub()
                Dim o_Box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmInputBox")
                If o_Box Is Nothing Then Return
                o_Timer.Dispose()
                If s_Text Is Nothing Then
                    o_Box.DialogResult = DialogResult.Cancel
                Else
                    Find(Of TextBox)(o_Box, "txtResponse").Text = s_Text
                    Find(Of Button)(o_Box, "btnOK").PerformClick()
                End If
            End Sub
        o_Timer.Start()
    End Sub

    ''' <summary>The add-in's view form, once a command has shown it.</summary>
    Friend Shared Function ViewForm() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "MainForm")
    End Function

    Friend Shared Function Find(Of T As Control)(ByVal o_Parent As Control, ByVal s_Name As String) As T
        Return CType(o_Parent.Controls.Find(s_Name, True)(0), T)
    End Function

    ''' <summary>
    ''' The host unloading the add-in. Only for other editions: in Pro, OnDisconnection's
    ''' Marshal.ReleaseComObject calls need COM objects, which the stand-in's are not.
    ''' </summary>
    Friend Sub Disconnect()
        Dim a_Custom As Array = New Object() {}
        o_AddIn.OnBeginShutdown(a_Custom)
        o_AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, a_Custom)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim o_Form As Form = ViewForm()
        If o_Form IsNot Nothing Then o_Form.Dispose()
    End Sub

End Class
